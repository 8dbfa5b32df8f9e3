' Carries the result of an IME conversion to event handlers: the converted text, whether it is a
' single character, and the length of the reading of the unconfirmed text. All three values are
' set once through the constructor and only read back through read-only properties, so an instance
' cannot change after the event is raised.
Namespace ImeComposition
''' <summary>
''' 入力で変換された時のイベント
''' </summary>
Public Class ConvertedEventArgs
        Inherits EventArgs

        ''<summary>変換が確定された時の文字</summary>
        Private yomi As String = String.Empty
        ''<summary>一文字かどうかの判断</summary>
        Private bSingle As Boolean
        ''<summary>未確定文字のフリガナの長さ</summary>
        Private yomiLength As Integer = 0

        ''' -------------------------------------------------------------------------------------------
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="f">変換が確定された時の文字</param>
        ''' <param name="singleFlag">一文字かどうかの判断</param>
        ''' <param name="friLen">長さ</param>
        ''' -------------------------------------------------------------------------------------------
        Public Sub New(ByVal f As String, ByVal singleFlag As Boolean, ByVal friLen As Integer)
            ' Stored as given; a Nothing argument replaces the String.Empty default, so a handler
            ' reading YomiString can still receive Nothing.
            yomi = f
            bSingle = singleFlag
            ' No range check is made, so a zero or negative length reaches YomiLen unchanged.
            yomiLength = friLen
        End Sub

        ''' -------------------------------------------------------------------------------------------
        ''' <summary>
        ''' 変換が確定された時の文字へのアクセサ
        ''' </summary>
        Public ReadOnly Property YomiString() As String
            Get
                Return yomi
            End Get
        End Property

        ''' -------------------------------------------------------------------------------------------
        ''' <summary>
        ''' 未確定文字のフリガナの長さへのアクセサ
        ''' </summary>
        Public ReadOnly Property YomiLen() As System.Int32
            Get
                Return yomiLength
            End Get
        End Property

        ''' -------------------------------------------------------------------------------------------
        ''' <summary>
        ''' 一文字かどうかの判断へのアクセサ
        ''' </summary>
        Public ReadOnly Property IsSingleChar() As Boolean
            Get
                Return bSingle
            End Get
        End Property

    End Class
End Namespace
