' Loads a message definition CSV once into a shared DataTable and answers lookups by message id.
' The shared constructor and every GetMessageData call run Initialize, which builds the file path
' from the assembly's location and, while the table is missing or empty, reads it through
' ReadFromCsv. ReadFromCsv chains Csv2ArrayList (raw lines to field lists), GetAryCsvList2Array
' (header plus data rows), the column-count checks and IsSyncColumnWithSetData (rows into a
' string-typed DataTable), and turns any failure into an empty table. The private steps clear and
' then record the shared last-error fields, so after a failed load they hold the exception caught
' in ReadFromCsv.
Option Explicit On
Option Infer Off
Option Strict On


Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.ComponentModel
Imports System.Data
Imports System.Reflection

Public NotInheritable Class MessageParser

#Region " CONSTキー"

    ''' <summary>
    ''' Appended to the folder above the assembly's directory; see Initialize for the resulting
    ''' path.
    ''' </summary>
    Private Const CSV_RESOURCE_PATH As String = "\resources"                       ' CSVファイルが格納されているリソースパス
    Private Const CSV_RESOURCE_NAME As String = "message.csv"                      ' メッセージ定義CSVファイル名
    ''' <summary>
    ''' Upper bound for the header width; the columns read in MessageUtils are MESSAGE_ID,
    ''' MESSAGE_TYPE, MESSAGE_TEXT, HELP_FILE and HELP_KEYWORD.
    ''' </summary>
    Private Const CSV_COLUMN_COUNT As Integer = 5                                  ' メッセージ定義CSV項目数  2019/09/13 ADD 

    Private Const DELIMITERS_CONMA As String = ","                                 ' CSVファイル読込カンマ区切り指定

#End Region

#Region " STATICフィールド"

    ''' <summary>メッセージ定義CSV読込結果データテーブル</summary>
    Private Shared _dtCsvData As DataTable = Nothing

    ''' <summary>最終処理結果エラーフラグ</summary>
    Private Shared _IsLastError As Boolean = False
    ''' <summary>最終処理結果メソッド名</summary>
    Private Shared _LastErrorMethodName As String = String.Empty
    ''' <summary>最終処理結果メッセージ</summary>
    Private Shared _LastErrorMessage As String = String.Empty
    ''' <summary>最終処理結果エラー情報</summary>
    Private Shared _LastErrorStackTrace As String = String.Empty
    ''' <summary>最終処理結果例外(Catch)</summary>
    Private Shared _LastErrorException As System.Exception = Nothing
    ''' <summary>最終処理結果行数</summary>
    Private Shared _LastErrorLineNumber As Long = 0

#End Region

#Region " PROPERTY"

    ''' <summary>最終処理結果エラーフラグ</summary>
    Public Shared Property IsLastError As Boolean
        Get
            Return _IsLastError
        End Get
        Set(ByVal value As Boolean)
            _IsLastError = value
        End Set
    End Property

    ''' <summary>最終処理結果</summary>
    Public Shared ReadOnly Property GetLastError4Log As String
        Get
            ' The line number is included only when it is nonzero; for example, a stored line
            ' number 12 puts 【エラー発生行】12 between the method name and the message.
            If GetLastErrorLineNumber = 0 Then
                Return String.Format("【メソッド】{0}" & _
                                     "【エラーメッセージ】{1}" & _
                                     "【StackTrace】{2}", _
                                      _LastErrorMethodName, _
                                      _LastErrorMessage, _
                                      _LastErrorStackTrace)
            Else
                Return String.Format("【メソッド】{0}" & _
                                     "【エラー発生行】{1}" & _
                                     "【エラーメッセージ】{2}" & _
                                     "【StackTrace】{3}", _
                                      _LastErrorMethodName, _
                                      _LastErrorLineNumber, _
                                      _LastErrorMessage, _
                                      _LastErrorStackTrace)
            End If
        End Get
    End Property

    ''' <summary>最終処理結果例外</summary>
    Public Shared ReadOnly Property GetLastErrorException As System.Exception
        Get
            Return _LastErrorException
        End Get
    End Property
    ''' <summary>最終処理結果例外セット</summary>
    Private Shared WriteOnly Property SetLastErrorException As System.Exception
        Set(value As System.Exception)
            _LastErrorException = value
        End Set
    End Property

    ''' <summary>最終処理結果メソッド名</summary>
    Public Shared ReadOnly Property GetLastErrorMethodName As String
        Get
            Return _LastErrorMethodName
        End Get
    End Property
    ''' <summary>最終処理結果メソッド名</summary>
    Private Shared WriteOnly Property SetLastErrorMethodName As String
        Set(value As String)
            _LastErrorMethodName = value
        End Set
    End Property

    ''' <summary>最終処理結果メッセージ</summary>
    Public Shared ReadOnly Property GetLastErrorMessage As String
        Get
            Return _LastErrorMessage
        End Get
    End Property
    ''' <summary>最終処理結果メッセージ</summary>
    Private Shared WriteOnly Property SetLastErrorMessage As String
        Set(value As String)
            _LastErrorMessage = value
        End Set
    End Property

    ''' <summary>最終処理結果エラー情報</summary>
    Public Shared ReadOnly Property GetLastErrorStackTrace As String
        Get
            Return _LastErrorStackTrace
        End Get
    End Property
    ''' <summary>最終処理結果エラー情報</summary>
    Private Shared WriteOnly Property SetLastErrorStackTrace As String
        Set(value As String)
            _LastErrorStackTrace = value
        End Set
    End Property

    ''' <summary>最終処理結果行番号</summary>
    Public Shared ReadOnly Property GetLastErrorLineNumber As Long
        Get
            Return _LastErrorLineNumber
        End Get
    End Property
    ''' <summary>最終処理結果行番号</summary>
    Private Shared WriteOnly Property SetLastErrorLineNumber As Long
        Set(value As Long)
            _LastErrorLineNumber = value
        End Set
    End Property

    ''' <summary>リソースフォルダパス</summary>
    Public Shared ReadOnly Property ResourcePath As String
        Get
            Return CSV_RESOURCE_PATH
        End Get
    End Property
    ''' <summary>リソースファイル名</summary>
    Public Shared ReadOnly Property ResourceName As String
        Get
            Return CSV_RESOURCE_NAME
        End Get
    End Property

    ''' <summary>自身のクラス名(PFLog Only)</summary>
    Private Shared ReadOnly Property MyClassName As String
        Get
            ' Reflection on the current method gives the declaring type's name, which is
            ' MessageParser.
            Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        End Get
    End Property

#End Region

#Region " コンストラクタ"

    ''' <summary>静的コンストラクタ(Initialize処理)</summary>
    Shared Sub New()
        ' Runs once per application domain before the class is first used, so the definitions are
        ' normally loaded before GetMessageData is first called.
        Call Initialize()
    End Sub
#End Region

#Region " DEBUG-LOG出力用マクロ"

    ''' <summary>
    ''' These helpers act only on the Stopwatch held in the caller's ByRef Object variable. That
    ''' variable must come from DebugLogPFS or DebugLogPFG before the matching stop call.
    ''' </summary>
    Private Shared Sub DebugLogPFS(ByRef sw As Object, className As Object, funcName As Object, msg As Object)
        sw = Stopwatch.StartNew
    End Sub

    Private Shared Sub DebugLogPFE(ByRef sw As Object, className As Object, funcName As Object, msg As Object)
        CType(sw, Stopwatch).Stop()
    End Sub

    Private Shared Sub DebugLogPFP(className As Object, funcName As Object, msg As Object)
    End Sub

    ''' <summary>
    ''' Reuses an existing Stopwatch by resetting it, or creates one when the variable is still
    ''' Nothing.
    ''' </summary>
    Private Shared Sub DebugLogPFG(ByRef sw As Object, className As Object, funcName As Object, msg As Object)
        If sw Is Nothing Then
            sw = Stopwatch.StartNew
        Else
            With CType(sw, Stopwatch)
                .Reset()
                .Start()
            End With
        End If
    End Sub

    Private Shared Sub DebugLogPFF(ByRef sw As Object, className As Object, funcName As Object, msg As Object)
        CType(sw, Stopwatch).Stop()
    End Sub
#End Region

#Region "EXTENSION -> Disposeメソッド"
    '// ####################################################################################
    '// EXTENSION-Dispose
    '// ####################################################################################
    Private Shared Sub DisposeObject(ByRef obj As DataTable)
        If Not obj Is Nothing Then
            obj.Clear()
            obj.Dispose()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As DataRow)
        If Not obj Is Nothing Then
            ' Delete marks the row as deleted in its table, or removes it outright if the row was
            ' only added.
            obj.Delete()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As DataView)
        If Not obj Is Nothing Then
            obj.Dispose()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As List(Of Object))
        If Not obj Is Nothing Then
            obj.Clear()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As List(Of String))
        If Not obj Is Nothing Then
            obj.Clear()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As List(Of String()))
        If Not obj Is Nothing Then
            obj.Clear()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As List(Of Integer))
        If Not obj Is Nothing Then
            obj.Clear()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As ArrayList)
        If Not obj Is Nothing Then
            obj.Clear()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As Hashtable)
        If Not obj Is Nothing Then
            obj.Clear()
        End If
        obj = Nothing
    End Sub
    Private Shared Sub DisposeObject(ByRef obj As String())
        If Not obj Is Nothing Then
            obj.Initialize()
        End If
        obj = Nothing
    End Sub
#End Region

#Region "EXTENSION -> ログ用エラークリア処理"
    '// ########################################################################################################################
    '// ログ用エラークリア処理
    '// ########################################################################################################################
    Private Shared Sub LastErrorClear()
        IsLastError = False
        SetLastErrorMessage = String.Empty
        SetLastErrorStackTrace = String.Empty
        SetLastErrorMethodName = String.Empty
        SetLastErrorException = Nothing
        SetLastErrorLineNumber = 0
    End Sub

    ''' <summary>エラーログ保存用のセットプロパティ</summary>
    ''' <param name="methodName">発生メソッド名[指定必須]</param>
    ''' <param name="lastException">発生Exception[nullの場合はStackTraceとException-Messageは使用不可]</param>
    ''' <param name="errorMessage">ExceptionのMessageをその文字列に差し替え["string.Empty"の場合は"lastException.Message"設定]</param>
    ''' <param name="errorLineNumber">発生行数[IO./カスタムエラー時に設定]</param>
    Private Shared Sub SetLastError(methodName As String, ByVal lastException As System.Exception, Optional ByVal errorMessage As String = "", Optional ByVal errorLineNumber As Long = 0)

        IsLastError = True
        SetLastErrorMethodName = methodName
        SetLastErrorLineNumber = errorLineNumber
        ' errorMessage only takes effect together with an exception. With a Nothing exception the
        ' message and stack trace are emptied, and only the method name and line number remain.
        If Not lastException Is Nothing Then
            SetLastErrorException = lastException
            SetLastErrorStackTrace = lastException.StackTrace
            If errorMessage <> String.Empty Then
                SetLastErrorMessage = errorMessage
            Else
                SetLastErrorMessage = lastException.Message
            End If
        Else
            SetLastErrorException = Nothing
            SetLastErrorMessage = String.Empty
            SetLastErrorStackTrace = String.Empty
        End If

    End Sub
#End Region

#Region "EXTENSION -> StrTok"
    '// ########################################################################################################################
    '// StrTok
    '// ########################################################################################################################
    Private Shared Function GetStrTok(ByRef strValue As String, strTerminate As String) As String
        Dim strToken As String = String.Empty
        Dim intTerminate As Integer = 0

        intTerminate = strValue.IndexOf(strTerminate)
        If intTerminate >= 0 Then
            If intTerminate = 0 Then
                strToken = String.Empty
            Else
                strToken = strValue.Substring(0, intTerminate)
            End If
            ' Skips exactly one character past the match, so the terminator is assumed to be a
            ' single character such as the comma.
            strValue = strValue.Substring(intTerminate + 1)
        Else
            strToken = strValue
            strValue = String.Empty
        End If
        Return strToken
    End Function
#End Region

#Region " Privateメソッド （共通）"

    ''' <summary>
    ''' CSV形式のファイルをロールバック処理にてListに格納(AUTO行数補正付)
    ''' </summary>
    ''' <param name="csvFile">CSV形式のファイル</param>
    ''' <param name="HasFieldsEnclosedInQuotes">"で囲まれている場合True(デフォルト:true)</param>
    ''' <param name="TrimWhiteSpace">空白文字を除去する場合True(デフォルト:false)</param>
    ''' <param name="CommentTokens">行頭に指定文字が含まれている場合スキップ(デフォルト:String.Empty)</param>
    ''' <param name="IsSetLineNumber">Target-CSVに行数を記載している場合True(デフォルト:false)</param>
    ''' <param name="ReadStopString">この文字列より前の行をListに格納し、連続文字列読み込みを止める(デフォルト:空文字＝すべて読み込む)</param>
    ''' <returns>Listとして格納(読み込みエラー時Nothing戻り値)</returns>
    ''' <history>
    ''' </history>
    Private Shared Function Csv2ArrayList(ByVal csvFile As String, _
                                          Optional ByVal HasFieldsEnclosedInQuotes As Boolean = True, _
                                          Optional ByVal TrimWhiteSpace As Boolean = False, _
                                          Optional ByVal CommentTokens As String = "", _
                                          Optional ByVal IsSetLineNumber As Boolean = False, _
                                          Optional ByVal ReadStopString As String = "") As ArrayList

        '/* 戻り値初期化 */
        Csv2ArrayList = Nothing
        Dim strCsvFile As String = String.Empty
        Dim tfp As TextFieldParser = Nothing
        Dim arrCsvLine() As String = Nothing
        Dim strCsvLine As String = String.Empty
        Dim lngLineNumber As Long = 0
        Dim sb As StringBuilder = Nothing
        Dim bolIsCsvLine As Boolean = False
        Dim bolIsSettingOk As Boolean = False

        LastErrorClear()

        Try
            Csv2ArrayList = New ArrayList
            strCsvFile = csvFile
            ' The file is read as code page 932 (Shift_JIS). The parser supplies EndOfData,
            ' LineNumber and whole lines through ReadLine, and the loop below splits each line
            ' into fields by hand.
            tfp = New TextFieldParser(strCsvFile, System.Text.Encoding.GetEncoding(932))
            tfp.TextFieldType = FieldType.Delimited
            tfp.Delimiters = New String() {DELIMITERS_CONMA}
            tfp.HasFieldsEnclosedInQuotes = HasFieldsEnclosedInQuotes

            tfp.TrimWhiteSpace = TrimWhiteSpace

            If Not CommentTokens = String.Empty Then
                tfp.CommentTokens = New String() {CommentTokens}
            End If

            Do Until tfp.EndOfData
                Try
                    '/* 初期化 */
                    Dim arrValueCol As List(Of String) = New List(Of String)
                    strCsvLine = String.Empty
                    bolIsCsvLine = False
                    bolIsSettingOk = False
                    '/* データ取得処理 */
                    lngLineNumber = tfp.LineNumber
                    If IsSetLineNumber Then
                        arrValueCol.Add(lngLineNumber.ToString)
                    End If
                    strCsvLine = tfp.ReadLine
                    ' A line starting with ReadStopString ends the whole read; that line and all
                    ' lines after it are dropped.
                    If Not ReadStopString.Equals(String.Empty) AndAlso strCsvLine.StartsWith(ReadStopString) Then Exit Do
                    '空行処理
                    If strCsvLine.Replace(DELIMITERS_CONMA, String.Empty).Trim.Length = 0 Then Exit Try

                    ' Each pass of this loop produces one field, and the loop ends once the
                    ' physical text is used up. Blank lines, holding only commas and whitespace,
                    ' never reach here: the Exit Try above skips them without adding an entry.
                    Do Until bolIsSettingOk
                        sb = Nothing
                        sb = New Text.StringBuilder
                        Dim bolIsCorrectCsv As Boolean = False
                        Dim intDoubleQuoteCount As Integer = 0
                        ' Tokens are joined until the field's quotes balance. For the line "a,b",c
                        ' the first token is "a with one quote, so a comma is appended, and the
                        ' next token b" completes "a,b" with two quotes ending in a quote.
                        Do Until bolIsCorrectCsv
                            '/* AUTO行補正処理 */
                            If strCsvLine.Length = 0 Then
                                If tfp.EndOfData Then
                                    Throw New Exception
                                End If
                                strCsvLine = tfp.ReadLine
                            End If

                            '// カンマ含有確認
                            If strCsvLine.Contains(DELIMITERS_CONMA) Then
                                bolIsCsvLine = True
                            Else
                                bolIsCsvLine = False
                            End If

                            '/* CSV促成処理 */
                            sb.Append(GetStrTok(strCsvLine, DELIMITERS_CONMA))

                            '/* DoubleQuote有無チェック */
                            intDoubleQuoteCount = sb.ToString.Length - sb.ToString.Replace("""", String.Empty).Length
                            ' With quotes, the field is complete when their count is even and the
                            ' last character is a quote. Without quotes, a single token is always
                            ' complete.
                            If intDoubleQuoteCount > 0 Then
                                If intDoubleQuoteCount Mod 2 = 0 AndAlso sb.ToString.LastIndexOf("""") = sb.ToString.Length - 1 Then
                                    bolIsCorrectCsv = True
                                End If
                            ElseIf intDoubleQuoteCount Mod 2 = 0 Then
                                bolIsCorrectCsv = True
                            End If

                            '/* CSV成立判定処理 */
                            If Not bolIsCorrectCsv Then
                                If bolIsCsvLine Then
                                    sb.Append(DELIMITERS_CONMA)
                                Else
                                    sb.Append(vbCrLf)
                                End If
                            End If

                        Loop

                        ' A quoted field loses its outer quotes and has doubled quotes collapsed,
                        ' so "say ""hi""" becomes say "hi".
                        If intDoubleQuoteCount > 0 Then
                            arrValueCol.Add(sb.ToString.Substring(1, sb.ToString.Length - 2).Replace("""""", """"))
                        Else
                            arrValueCol.Add(sb.ToString)
                        End If

                        '/* CSV行成立判定処理 */
                        If strCsvLine.Length = 0 Then
                            If bolIsCsvLine Then
                                arrValueCol.Add(String.Empty)
                            End If
                            bolIsSettingOk = True
                        End If
                    Loop

                    Csv2ArrayList.Add(arrValueCol)

                    '/* 例外処理 */
                Catch ex As Exception
                    ' A record that fails to parse still occupies a slot as a single empty field,
                    ' preceded by its line number when requested, so the positions of later
                    ' records are kept.
                    If IsSetLineNumber Then
                        Csv2ArrayList.Add(New List(Of String)(New String() {lngLineNumber.ToString, String.Empty}))
                    Else
                        Csv2ArrayList.Add(New List(Of String)(New String() {String.Empty}))
                    End If

                Finally
                    DisposeObject(arrCsvLine)
                End Try

            Loop

        Catch ex As Exception
            ' A failure outside the per-record handler, such as a missing or unreadable file,
            ' discards the partial list so the method returns Nothing. The line number is stored
            ' only if the parser had been created.
            SetLastError(MethodBase.GetCurrentMethod().Name, ex)
            If Not tfp Is Nothing Then SetLastErrorLineNumber = lngLineNumber
            DisposeObject(Csv2ArrayList)
        Finally
            ' The parser is closed on every path, so the file is released even when reading fails.
            If Not tfp Is Nothing Then
                tfp.Close()
                tfp.Dispose()
                tfp = Nothing
            End If
            DisposeObject(arrCsvLine)
            sb = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Privateメソッド（ArrayList=>到達文字列マッチ配列変換処理【ColumnStructure】）
    ''' </summary>
    ''' <param name="aryCsvList">ArrayList(CSVダウンロード文字列クラス)</param>
    ''' <param name="arrColumnName">String[](カラム定義文字列配列)</param>
    ''' <param name="arrColumnData">List(Of String[])(カラム定義文字列配列を持ったレコードリスト)</param>
    ''' <param name="intOffsetLine">スキップ行数(デフォルト0:頭から)※カラム定義を修正する行がある場合使用する。また、見出し行がある場合見出し行数+1を設定</param>
    ''' <param name="intEndLine">終了行数(デフォルト-1[全て])</param>
    ''' <param name="arrSearchThisHeaderLine">見出し行検索をするためのカラム項目配列(デフォルトNothing＝任意の場所で見出し行を検索しない)</param>
    ''' <returns>Boolean(True:OK/False:NG)</returns>
    ''' <history>
    ''' </history>
    Private Shared Function GetAryCsvList2Array(ByVal aryCsvList As ArrayList, _
                                                ByRef arrColumnName() As String, _
                                                ByRef arrColumnData As List(Of String()), _
                                                ByVal intOffsetLine As Integer, _
                                                Optional ByVal intEndLine As Integer = -1, _
                                                Optional ByVal arrSearchThisHeaderLine As List(Of String) = Nothing) As Boolean

        Dim bolReturnCode As Boolean = False
        Dim intLineCount As Integer = 0
        Dim bolSetHeader As Boolean = False
        Dim intAddLine As Integer = 0

        LastErrorClear()

        Try
            ' Both outputs are reset first. On failure the Finally block empties them again, so
            ' callers see Nothing rather than partial results.
            DisposeObject(arrColumnName)
            DisposeObject(arrColumnData)
            arrColumnData = New List(Of String())
            '/* 項目設定処理 */
            For Each lstColData As List(Of String) In aryCsvList
                intLineCount += 1
                If arrSearchThisHeaderLine Is Nothing Then
                    ' Without a header search, rows up to intOffsetLine are skipped and, when
                    ' intEndLine is positive, rows after it end the scan. For example, offset 0
                    ' and end -1 keep every row, with the first becoming the header.
                    If Not intLineCount > intOffsetLine Then Continue For
                    If intEndLine > 0 AndAlso intLineCount > intEndLine Then Exit For
                Else
                    ' With a header search, rows are skipped until one whose comma-joined fields
                    ' equal the search fields. intAddLine then shifts intEndLine so it counts from
                    ' that row, so a match on row 4 with intEndLine 10 stops after row 13.
                    If Not bolSetHeader AndAlso Not Join(arrSearchThisHeaderLine.ToArray, DELIMITERS_CONMA).Equals(Join(lstColData.ToArray, DELIMITERS_CONMA)) AndAlso intAddLine = 0 Then Continue For

                    If Join(arrSearchThisHeaderLine.ToArray, DELIMITERS_CONMA).Equals(Join(lstColData.ToArray, DELIMITERS_CONMA)) Then
                        intAddLine = intLineCount - 1
                    ElseIf intEndLine > 0 AndAlso intLineCount > intEndLine + intAddLine Then
                        Exit For
                    End If
                End If

                ' The first row that passes the filters becomes the column names, and every later
                ' one becomes a data row.
                If Not bolSetHeader Then
                    arrColumnName = lstColData.ToArray
                    bolSetHeader = True
                Else
                    arrColumnData.Add(lstColData.ToArray)
                End If
            Next
            bolReturnCode = True
            '/* 例外処理 */
        Catch ex As Exception
            SetLastError(MethodBase.GetCurrentMethod().Name, ex)
            bolReturnCode = False
        Finally
            If bolReturnCode = False Then
                DisposeObject(arrColumnName)
                DisposeObject(arrColumnData)
            End If
        End Try

        GetAryCsvList2Array = bolReturnCode

    End Function

    ''' <summary>
    ''' Privateメソッド（Arrayデータ=>TEMP-DataTable作成）
    ''' </summary>
    ''' <param name="arrColumnName">String[](カラム定義文字列配列(TITLE設定))</param>
    ''' <returns>cDataTable(TEMP-DataTable)</returns>
    ''' <remarks>それぞれcheck後のみのコール前提(切って返却)</remarks>
    ''' <history>
    ''' </history>
    Private Shared Function CreateDataTableFromArray(ByVal arrColumnName() As String) As DataTable

        CreateDataTableFromArray = Nothing
        Dim dtTable As DataTable = New DataTable
        ' Every column is String-typed, and a repeated header name makes Columns.Add throw
        ' DuplicateNameException.
        For intColumnCount As Integer = 0 To arrColumnName.Count - 1
            dtTable.Columns.Add(arrColumnName(intColumnCount).ToString, GetType(System.String))
        Next

        CreateDataTableFromArray = dtTable.Copy()

    End Function

    ''' <summary>
    ''' Privateメソッド（CheckCsvデータ数）
    ''' </summary>
    ''' <param name="arrDataCol">String(CSVデータ行1行分配列)</param>
    ''' <param name="intColumnCount">Integer(カラム数)</param>
    ''' <returns>bolean(true:OK/FALSE:NG)</returns>
    ''' <history>
    ''' </history>
    Private Shared Function IsMatchColumnCount(ByVal arrDataCol() As String, ByVal intColumnCount As Integer) As Boolean

        ' Only too many columns fails. With intColumnCount 5, a 6-column header returns False
        ' while 3 or 5 columns pass, and a count of 0 or less turns the check off.
        If intColumnCount > 0 AndAlso arrDataCol.Length > intColumnCount Then
            IsMatchColumnCount = False
        Else
            IsMatchColumnCount = True
        End If

    End Function

    ''' <summary>
    ''' Privateメソッド（カラム数とデータ同期格納処理【ColumnStructure版】）
    ''' </summary>
    ''' <param name="arrColumnName">String[](カラム定義文字列配列)</param>
    ''' <param name="arrDataValue">List(Of String[])(カラム定義文字列配列を持ったレコードリスト)</param>
    ''' <param name="dtTable">DataTable(見出しに対するデータテーブル)</param>
    ''' <param name="intErrorCount">Integer(OUT:障害発生件数)</param>
    ''' <returns>Boolean(true:OK/False:NG)※intErrorCount>件数発生時False</returns>
    ''' <remarks>それぞれcheck後のみのコール前提</remarks>
    ''' <history>
    ''' </history>
    Private Shared Function IsSyncColumnWithSetData(ByVal arrColumnName() As String, _
                                                    ByVal arrDataValue As List(Of String()), _
                                                    ByRef dtTable As DataTable, _
                                                    ByRef intErrorCount As Integer) As Boolean
        IsSyncColumnWithSetData = True
        Dim intColumnCount As Integer = 0
        intColumnCount = arrColumnName.Count
        intErrorCount = 0
        ' The ByRef table is replaced, so ReadFromCsv receives the built table through its own
        ' return variable.
        DisposeObject(dtTable)
        dtTable = CreateDataTableFromArray(arrColumnName)

        For lngCount As Integer = 0 To arrDataValue.Count - 1
            ' Rows longer than the header are counted instead of added and make the result False.
            ' With 5 columns, a 6-field row is an error, a 5-field row is added as is, and a
            ' 3-field row is first padded with two Nothing entries.
            If arrDataValue(lngCount).Count > intColumnCount Then
                intErrorCount += 1
                IsSyncColumnWithSetData = False
            ElseIf arrDataValue(lngCount).Count = intColumnCount Then
                dtTable.Rows.Add(arrDataValue(lngCount).ToArray)
            Else
                Array.Resize(arrDataValue(lngCount), intColumnCount)
                dtTable.Rows.Add(arrDataValue(lngCount).ToArray)
            End If
        Next

    End Function

    ''' <summary>
    ''' Shared型CSVデータ読み込み処理(メッセージ定義ファイル)
    ''' </summary>
    Private Shared Sub Initialize()

        ' Loading happens again whenever the cache is empty, so a failed read is retried on each
        ' lookup rather than remembered.
        If _dtCsvData Is Nothing OrElse _dtCsvData.Rows.Count <= 0 Then
            ' The file is looked for in the resources folder beside the assembly's folder, so an
            ' assembly at C:\app\bin\App.dll gives C:\app\resources\message.csv.
            Dim strlocaldevelop As String = String.Empty
            '/* オフライン実行されておりリソースが存在する場合は当ファイルを参照する */
            strlocaldevelop = String.Format("{0}{1}\{2}", Directory.GetParent(Reflection.Assembly.GetExecutingAssembly.Location).Parent.FullName, _
                                                          CSV_RESOURCE_PATH, _
                                                          CSV_RESOURCE_NAME)
            '/* CSVファイル読込履歴 */
            _dtCsvData = ReadFromCsv(strlocaldevelop)
        End If

    End Sub

    ''' <summary>
    ''' ロールバック処理によるCSVファイル読み込み処理
    ''' </summary>
    ''' <param name="strResourceCsv">CSVファイル名</param>
    ''' <returns>cDataTable</returns>
    Private Shared Function ReadFromCsv(ByVal strResourceCsv As String) As DataTable

        ReadFromCsv = Nothing
        Dim sw As Object = Nothing
        Dim aryCsvList As ArrayList = Nothing
        Dim arrColumnName() As String = Nothing
        Dim arrColumnData As List(Of String()) = Nothing
        Dim intErrorCount As Integer = 0

        Try
            DebugLogPFS(sw, MyClassName, MethodBase.GetCurrentMethod().Name, "CSVファイル読み込み")

            ' A missing file is reported by name before any parsing starts. Every check in this
            ' block throws into the Catch below, so a failed load never leaves a partly filled
            ' table.
            If Not File.Exists(strResourceCsv) Then Throw New Exception(String.Format("{0} が存在しません。", CSV_RESOURCE_NAME))

            aryCsvList = Csv2ArrayList(strResourceCsv)
            ' Offset 0 with no header search means the first non-blank line of the CSV is taken as
            ' the column names.
            If Not GetAryCsvList2Array(aryCsvList, arrColumnName, arrColumnData, 0) Then Throw New Exception("CSVファイルからデータ項目の取得に失敗しました。")
            ' A header with no data rows is also rejected, so a definition file must hold at least
            ' one message.
            If (arrColumnName Is Nothing OrElse arrColumnName.Count = 0) Or (arrColumnData Is Nothing OrElse arrColumnData.Count = 0) Then Throw New Exception("CSVファイルのデータ情報が存在しないか取得できませんでした。")
            If Not IsMatchColumnCount(arrColumnName, CSV_COLUMN_COUNT) Then Throw New Exception("CSVファイルのカラム数が一致しません。")
            ' The table is built directly into ReadFromCsv through the ByRef parameter, and a row
            ' wider than the header makes the Catch below discard it.
            If Not IsSyncColumnWithSetData(arrColumnName, arrColumnData, ReadFromCsv, intErrorCount) Then Throw New Exception("CSVファイルのカラム数が一致しません。")
            DebugLogPFP(MyClassName, MethodBase.GetCurrentMethod().Name, String.Format("{0} を読み込みました。", CSV_RESOURCE_NAME))

        Catch ex As Exception
            DebugLogPFP(MyClassName, MethodBase.GetCurrentMethod().Name, String.Format("{0} の読み込みに失敗しました。【エラー内容】{1}", CSV_RESOURCE_NAME, ex.Message))
            ' This overwrites the last-error state left by the earlier steps, so callers see this
            ' method's exception.
            SetLastError(MethodBase.GetCurrentMethod().Name, ex)
            DisposeObject(ReadFromCsv)
        Finally
            DebugLogPFE(sw, MyClassName, MethodBase.GetCurrentMethod().Name, "CSVファイル読み込み")
            ' An empty table replaces Nothing, so Initialize never stores Nothing. Its zero row
            ' count is what triggers a reload.
            If ReadFromCsv Is Nothing Then
                ReadFromCsv = New DataTable
            End If

            DisposeObject(aryCsvList)
            DisposeObject(arrColumnName)
            DisposeObject(arrColumnData)
        End Try

        Return ReadFromCsv.Copy()
    End Function

    ''' <summary>
    ''' CSVデータからの条件に見合うデータを取得
    ''' </summary>
    ''' <param name="dtSource">取得元CSVデータテーブル</param>
    ''' <param name="strWhere">取得したい条件</param>
    ''' <returns>データテーブル</returns>
    Private Shared Function GetFilterData(dtSource As DataTable, ByVal strWhere As String) As DataTable

        GetFilterData = Nothing
        Dim dv As DataView = Nothing

        ' A Nothing source gives Nothing and an empty filter gives a full copy. Otherwise the rows
        ' matching the DataView filter are returned sorted by MESSAGE_ID, which needs that column
        ' to exist.
        If dtSource Is Nothing Then
            GetFilterData = Nothing
        ElseIf String.Empty.Equals(strWhere) Then
            GetFilterData = dtSource.Copy
        Else
            dv = dtSource.Copy.DefaultView
            dv.RowFilter = strWhere
            dv.Sort = "MESSAGE_ID"
            Dim dt As DataTable = dv.ToTable.Copy()
            DisposeObject(dv)
            GetFilterData = dt.Copy()
        End If

    End Function

#End Region

    ''' <summary>
    ''' メッセージデータ取得
    ''' </summary>
    ''' <param name="strMessageId">MessageID</param>
    ''' <returns>データテーブル</returns>
    Public Shared Function GetMessageData(strMessageId As String) As DataTable

        GetMessageData = Nothing
        Dim dt As DataTable = Nothing

        Try
            ' Initialize reloads the definitions only when the cache is empty, so a normal lookup
            ' costs just the filter below.
            Initialize()

            ' Single quotes are doubled for the filter expression, so an id O'1 becomes MESSAGE_ID
            ' = 'O''1'. An id with no definition yields an empty table.
            dt = GetFilterData(_dtCsvData.Copy(), String.Format("MESSAGE_ID = '{0}'", Replace(strMessageId, "'", "''")))

            If dt Is Nothing Then
                GetMessageData = Nothing
            Else
                GetMessageData = dt.Copy
            End If

        Catch ex As Exception
            ' Exceptions reach the caller. This includes lookups after a failed load, since the
            ' empty cached table has no MESSAGE_ID column for the filter and sort to use.
            Throw ex
        End Try

    End Function

End Class
