''' <summary>
''' dbo.PMModuleList（モジュールリトアイテムの値の集合体）
''' </summary>
Friend Class ModuleList

#Region "フィールド定義"
    ''' <summary>
    ''' ファイル名＝dbo.PMModuleList.FileId
    ''' </summary>
    Private _fileId As String


    ''' <summary>
    ''' ファイルサイズ（バイト数）＝dbo.PMModuleList.FileSize
    ''' </summary>
    Private _fileSize As Integer


    ''' <summary>
    ''' 　ダウンロードしたファイルの格納パス＝dbo.PMModuleList.LocalPath
    ''' </summary>
    Private _localPath As String

#End Region

#Region "プロパティ定義"
    ''' <summary>
    ''' ファイル名
    ''' </summary>
    Public Property FileId() As String
        Get
            Return _fileId
        End Get
        Set(ByVal value As String)
            _fileId = value
        End Set
    End Property


    ''' <summary>
    ''' ファイルサイズ（バイト数）
    ''' </summary>
    Public Property FileSize() As Integer
        Get
            Return _fileSize
        End Get
        Set(ByVal value As Integer)
            _fileSize = value
        End Set
    End Property

    ''' <summary>
    ''' ダウンロードしたファイルの格納パス
    ''' </summary>
    Public Property LocalPath() As String
        Get
            Return _localPath
        End Get
        Set(ByVal value As String)
            ' The environment variable is expanded when the value is set, so the getter always
            ' returns the expanded path.
            _localPath = replaceEnvVal(value)
        End Set
    End Property

#End Region

#Region "ディレクトリPathに「%」で囲まれた文字列があった場合、その文字を環境変数に置換する処理"
    ''' <summary>
    ''' 環境変数を置換する処理
    ''' </summary>
    ''' <param name="inputString"></param>
    Private Function replaceEnvVal(ByVal inputString As String) As String
        Dim match As System.Text.RegularExpressions.Match = Nothing '「%」で囲まれた文字列検索（入力パラメータ「inputString」）
        Dim returnValue As String = String.Empty                    '戻り値

        ' The pattern stops at the next "%", so each "%" pair is matched separately. For example,
        ' "%A%\x\%B%" gives the two names "A" and "B".
        Dim rgx As New System.Text.RegularExpressions.Regex("\%[^%]*\%")

        ' A Nothing input makes Regex.Match throw an ArgumentNullException.
        match = rgx.Match(inputString)

        ' If there is no "%" pair, the input is returned unchanged.
        If String.IsNullOrEmpty(match.ToString()) Then
            '「%」で囲まれた文字列がない場合

            '引数「inputString」をそのまま返却する
            returnValue = inputString

        Else
            '引数の文字列内に「%」で囲まれた文字が見つかった場合

            '「%」判定文字を除去し、取得。（例：「%ProgramFiles(x86)%」⇒「ProgramFiles(x86)」）後環境変数に格納
            '取得できた環境変数を元値に置換し返却する
            returnValue = rgx.Replace(inputString, Function(m) If(Environment.GetEnvironmentVariable(m.ToString().Replace("%", "")), m.ToString()))

        End If

        ' An undefined variable gives Nothing, and its "%" pair is then kept as written. For
        ' example, "%UNSET%\m" stays "%UNSET%\m".
        Return returnValue

    End Function
#End Region

End Class
