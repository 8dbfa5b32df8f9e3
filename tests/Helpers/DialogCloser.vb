Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Test helper: answers every modal window (a MessageBox or a program's own dialog) that the code
''' under test opens while it is alive, from a background thread, and records what each showed.
''' <code>
''' Using closer As New DialogCloser(DialogResult.No)   ' or New DialogCloser(Keys.Enter)
'''     result = code that shows a box
''' End Using
''' Assert.Equal("text", closer.Seen(0).Text)
''' </code>
''' A DialogResult presses the button that gives it (by its DialogResult, else by its caption, as
''' Mono's MessageBox buttons carry only "Yes", "No", "OK", ...); Keys.Enter presses the focused
''' (else the accept) button. A window without that button is closed.
''' </summary>
Public Class DialogCloser
    Implements IDisposable

    ''' <summary>What one closed window showed.</summary>
    Public Class Shown
        Public Title As String
        ''' <summary>The message of a MessageBox, else the texts of the window's controls, one a line.</summary>
        Public Text As String
        ''' <summary>The captions of the window's buttons, left to right as created.</summary>
        Public Buttons As String()
    End Class

    Private ReadOnly _answer As DialogResult
    Private ReadOnly _key As Keys
    Private ReadOnly _seen As New List(Of Shown)
    Private ReadOnly _handled As New HashSet(Of Form)
    Private ReadOnly _thread As Thread
    Private _stop As Boolean

    Public Sub New(ByVal answer As DialogResult)
        Me.New(answer, Keys.None)
    End Sub

    Public Sub New(ByVal key As Keys)
        Me.New(DialogResult.None, key)
    End Sub

    Private Sub New(ByVal answer As DialogResult, ByVal key As Keys)
        _answer = answer
        _key = key
        _thread = New Thread(AddressOf Watch) With {.IsBackground = True}
        _thread.Start()
    End Sub

    ''' <summary>The windows closed so far, in order.</summary>
    Public ReadOnly Property Seen As List(Of Shown)
        Get
            SyncLock _seen
                Return New List(Of Shown)(_seen)
            End SyncLock
        End Get
    End Property

    Private Sub Watch()
        While Not _stop
            Thread.Sleep(100)
            Dim forms As Form() = {}
            Try
                forms = Application.OpenForms.Cast(Of Form)().ToArray()
            Catch ex As InvalidOperationException
                Continue While ' the list changed while it was read
            End Try
            For Each f As Form In forms
                If _handled.Contains(f) OrElse Not f.IsHandleCreated OrElse Not f.Visible OrElse Not f.Modal Then Continue For
                _handled.Add(f)
                Try
                    f.Invoke(New Action(Sub() Answer(f)))
                Catch ex As Exception
                    ' the window closed by itself meanwhile
                End Try
            Next
        End While
    End Sub

    ''' <summary>Runs on the window's own thread.</summary>
    Private Sub Answer(ByVal f As Form)
        Dim buttons As List(Of Button) = AllControls(f).OfType(Of Button)().ToList()
        Dim message As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim shown As New Shown With {
            .Title = f.Text,
            .Text = If(message IsNot Nothing, CStr(message.GetValue(f)),
                       String.Join(vbLf, AllControls(f).Where(Function(c) Not TypeOf c Is Button AndAlso c.Text <> "").Select(Function(c) c.Text))),
            .Buttons = buttons.Select(Function(b) b.Text.Replace("&", "")).ToArray()}
        SyncLock _seen
            _seen.Add(shown)
        End SyncLock

        Dim target As IButtonControl = Nothing
        If _key = Keys.Enter Then
            target = If(TryCast(f.ActiveControl, IButtonControl), f.AcceptButton) ' as the key would: the focused button first
        Else
            target = If(buttons.FirstOrDefault(Function(b) b.DialogResult = _answer),
                        buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = _answer.ToString()))
        End If
        If target IsNot Nothing Then
            target.PerformClick()
        Else
            f.Close()
        End If
    End Sub

    Private Shared Iterator Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each child As Control In AllControls(c)
                Yield child
            Next
        Next
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _stop = True
        _thread.Join()
    End Sub

End Class
