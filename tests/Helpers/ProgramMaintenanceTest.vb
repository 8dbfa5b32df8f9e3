Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Test helper of the program-maintenance parts (UTL3PM03, UTL3PM02, UTL3PM01): a temp folder (dir,
''' ending in "/") and a list file in it for each test, modules put in the stand-in server, the log of
''' a licence ID, and a form run as Application.Run does, its message boxes answered.
''' </summary>
Public MustInherit Class ProgramMaintenanceTest
    Implements IDisposable

    Protected ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "PM_" & Guid.NewGuid().ToString("N")) & "/"
    Protected ReadOnly list As String = dir & "list.txt"

    Protected Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>A zip holding the named files, each holding its own name.</summary>
    Protected Shared Function Zip(ByVal ParamArray names As String()) As Byte()
        Using z As New Ionic.Zip.ZipFile(), stream As New MemoryStream()
            For Each name As String In names
                z.AddEntry(name, Text.Encoding.UTF8.GetBytes(name))
            Next
            z.Save(stream)
            Return stream.ToArray()
        End Using
    End Function

    ''' <summary>Puts a module with the named files in the stand-in; returns its list entry LocalPath|FileId|FileSize.</summary>
    Protected Shared Function PutModule(ByVal table As String, ByVal localPath As String, ByVal ParamArray names As String()) As String
        Dim fileId As String = Guid.NewGuid().ToString("N")
        Dim bytes As Byte() = Zip(names)
        StubServer.PutModule(table, fileId, bytes, localPath, "1.0.0.0")
        Return localPath & "|" & fileId & "|" & bytes.Length
    End Function

    ''' <summary>The log of a licence ID, where the programs' Logger.Configure puts it.</summary>
    Protected Shared Function LogOf(ByVal licenceId As String) As String
        Dim file As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "UTL", "log", licenceId & ".log")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    ''' <summary>Writes the list file (unless entries is Nothing) and runs the update window on it; returns what its boxes showed.</summary>
    Protected Function RunOnList(Of T As Form)(ByVal entries As String, ByVal form As T, Optional ByVal onShown As Action(Of T) = Nothing) As List(Of DialogCloser.Shown)
        If entries IsNot Nothing Then File.WriteAllText(list, entries)
        Return RunForm(form, If(onShown Is Nothing, Nothing, Sub() onShown(form)))
    End Function

    ''' <summary>Shows a form as Application.Run does, answering its message boxes; returns what they showed.</summary>
    Protected Shared Function RunForm(ByVal form As Form, Optional ByVal onShown As Action = Nothing) As List(Of DialogCloser.Shown)
        Using closer As New DialogCloser(DialogResult.OK), shownForm As Form = form
            If onShown IsNot Nothing Then AddHandler form.Shown, Sub() onShown()
            Application.Run(form)
            Return closer.Seen
        End Using
    End Function

    ''' <summary>The Esc key on a form, through its own KeyDown handler.</summary>
    Protected Shared Sub PressEsc(ByVal form As Form)
        form.GetType().GetMethod(form.Name & "_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {form, New KeyEventArgs(Keys.Escape)})
    End Sub

End Class
