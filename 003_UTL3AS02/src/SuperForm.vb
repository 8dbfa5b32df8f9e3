''' <summary>
''' Base form for the application's windows. Its shared helpers can be called without creating an
''' instance.
''' </summary>
Public Class SuperForm

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "●呼出し処理Public(共通ルーチン)"
    '======================================================================
    '　概　要：Configファイルの値を取得するメソッド
    '　機能説明：ConfigReader の getConfigStr(ByVal pstrKeyword As String) メソッドを呼び出す
    '＊======================================================================
    ' ''' <summary>
    ' ''' PURPOSE   : Configファイルの値を取得する関数
    ' ''' PARAMETER : pstrKeyword String：
    ' '''           :     Return    String：
    ' ''' NOTE      : 
    ' ''' </summary>
    ' ''' <param name="pstrKeyword"></param>
    ' ''' <returns></returns>
    ' ''' <remarks></remarks>
    Public Shared Function getConfigStr(ByVal pstrKeyword As String) As String

        ' Configファイルの値を取得
        Return ConfigReader.getConfigStr(pstrKeyword)
    End Function

    ''' <summary>
    ''' PURPOSE   : メッセージ表示、ステータスバー対応(ブラウザ時用)
    ''' PARAMETER : 
    '''           : messageCode (String) 必須,メッセージコード
    '''           : messageParam (String) ※可変長文,メッセージパラメータ
    '''           :     return Long,メッセージの返事(つまり使用者はどのボタンを押したか)
    ''' NOTE      : 
    ''' </summary>
    ''' <param name="messageCode"></param>
    ''' <param name="messageParam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function message(ByVal messageCode As String, ByVal ParamArray messageParam As String()) As Long
        ' A single code becomes a one-element array, and its parameters become the one matching
        ' row, so code i always pairs with parameter row i. When no parameters are given, the row
        ' is an empty array rather than Nothing.
        Return messageTitle(New String() {messageCode}, Nothing, New String()() {messageParam})
    End Function

    ''' <summary>
    ''' PURPOSE   : メッセージ表示、ステータスバー対応(ブラウザ時用)
    ''' PARAMETER : messageCode (String()) 必須,メッセージコードの配列
    '''           : messageParam (String()()) 必須,メッセージパラメータ
    '''           :     Return Long,メッセージの返事(つまり使用者はどのボタンを押したか)
    ''' NOTE      : 
    ''' </summary>
    ''' <param name="messageCode"></param>
    ''' <param name="messageParam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function message(ByVal messageCode As String(), ByVal ParamArray messageParam As String()()) As Long
        ' Passing Nothing as the title makes messageTitle take the title from the active window.
        Return messageTitle(messageCode, Nothing, messageParam)
    End Function

    ''' <summary>
    ''' PURPOSE   : メッセージ表示、ステータスバー対応(ブラウザ時用)
    ''' PARAMETER : messageCode (String)  必須,メッセージコード
    '''           : myWindowTitle (String)  必須,対象ウィンドーのタイトル
    '''           : messageParam (String) ※可変長文,メッセージパラメータ
    '''           : Return Long,メッセージの返事(つまり使用者はどのボタンを押したか)
    ''' NOTE      : 
    ''' </summary>
    ''' <param name="messageCode"></param>
    ''' <param name="myWindowTitle"></param>
    ''' <param name="messageParam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function messageTitle(ByVal messageCode As String, ByVal myWindowTitle As String, ByVal ParamArray messageParam As String()) As Long
        Return messageTitle(New String() {messageCode}, myWindowTitle, New String()() {messageParam})
    End Function

    ''' <summary>
    ''' PURPOSE   : メッセージ表示、ステータスバー対応(ブラウザ時用)
    ''' PARAMETER : messageCode (String()) 必須,メッセージコードの配列
    '''           : myWindowTitle (String)  必須,対象ウィンドーのタイトル
    '''           : messageParam (String()())  必須,メッセージパラメータ配列
    '''           : Return Long,メッセージの返事(つまり使用者はどのボタンを押したか)
    ''' NOTE      : 
    ''' </summary>
    ''' <param name="messageCode"></param>
    ''' <param name="myWindowTitle"></param>
    ''' <param name="messageParam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function messageTitle(ByVal messageCode As String(), ByVal myWindowTitle As String, ByVal ParamArray messageParam As String()()) As Long

        ' A new MessageClass is created for each call, and its return value is passed back
        ' unchanged.
        Dim msg As New MessageClass
        ' In VB, comparing a String with = Nothing is also true for "", so an empty title triggers
        ' the lookup as well. When there is no active form, for example when the application is
        ' not in the foreground, the title stays as it was given.
        If myWindowTitle = Nothing AndAlso Form.ActiveForm IsNot Nothing Then
            myWindowTitle = Form.ActiveForm.Text
            ' In an MDI parent, the active child's title replaces the parent's title.
            If Form.ActiveForm.ActiveMdiChild IsNot Nothing Then
                myWindowTitle = Form.ActiveForm.ActiveMdiChild.Text
            End If
        End If
        Return msg.message(messageCode, myWindowTitle, messageParam)

    End Function
#End Region

End Class
