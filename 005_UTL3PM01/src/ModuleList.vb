Imports System.Text.RegularExpressions

#Region "モジュールリスト格納クラス"
''' <summary>
''' One row of the module list. LocalPath is expanded at the moment it is set.
''' </summary>
Public Class ModuleList

#Region "列挙体定義"
#End Region

#Region "定数定義"
#End Region

#Region "変数定義"
    ''' <summary>ファイルＩＤ</summary>
    Private _fileId As String

    ''' <summary>ファイルバージョン</summary>
    Private _fileVersion As String

    ''' <summary>ファイルサイズ</summary>
    Private _fileSize As Integer

    ''' <summary>ファイル名</summary>
    Private _fileName As String

    ''' <summary>最終更新日時</summary>
    Private _lastUpdateDaytime As DateTime

    ''' <summary>ファイルパス情報（nullの場合あり）</summary>
    Private _localPath As String

#End Region

#Region "プロパティ定義"

    ''' <summary>ファイルＩＤ</summary>
    ''' <returns></returns>
    Public Property FileId As String
        Get
            Return _fileId
        End Get
        Set(value As String)
            _fileId = value
        End Set
    End Property

    ''' <summary>ファイルバージョン</summary>
    ''' <returns></returns>
    Public Property FileVersion As String
        Get
            Return _fileVersion
        End Get
        Set(value As String)
            _fileVersion = value
        End Set
    End Property

    ''' <summary>ファイルサイズ</summary>
    ''' <returns></returns>
    Public Property FileSize As Integer
        Get
            Return _fileSize
        End Get
        Set(value As Integer)
            _fileSize = value
        End Set
    End Property

    ''' <summary>ファイル名</summary>
    ''' <returns></returns>
    Public Property FileName As String
        Get
            Return _fileName
        End Get
        Set(value As String)
            _fileName = value
        End Set
    End Property

    ''' <summary>最終更新日時</summary>
    ''' <returns></returns>
    Public Property LastUpdateDaytime As DateTime
        Get
            Return _lastUpdateDaytime
        End Get
        Set(value As DateTime)
            _lastUpdateDaytime = value
        End Set
    End Property

    ''' <summary>ファイルパス情報</summary>
    ''' <returns></returns>
    Public Property LocalPath As String
        Get
            Return _localPath
        End Get
        Set(value As String)
            ' The stored value is already expanded, so the getter never returns the %NAME% form.
            _localPath = replaceEnvVal(value)
        End Set
    End Property
#End Region


#Region "コンストラクタ"
#End Region

#Region "関数定義"

    ''' <summary>
    ''' The pattern matches each %NAME% token separately. For example, "%APPDATA%\x" looks
    ''' up APPDATA and replaces the token. An undefined variable returns Nothing, so the token is
    ''' kept as written. The input must not be Nothing.
    ''' </summary>
    Private Function replaceEnvVal(ByVal inputString As String) As String

        Dim myRegex As New Regex("\%[^%]+\%")
        Dim myMatch As Match = myRegex.Match(inputString)
        'マッチ判定
        If String.IsNullOrEmpty(myMatch.ToString) Then
            ' Input with no %...% pair is returned unchanged.
            Return inputString
        Else
            Return myRegex.Replace(inputString, Function(m As Match) If(System.Environment.GetEnvironmentVariable(m.Value.Replace("%", "")), m.Value))
        End If

    End Function
#End Region

End Class
#End Region
