' Applies a screen colour scheme for a colour pattern. SetDisplayColor stores the pattern code in
' DisplaySettings, and GetDisplayColorCsv reads a Shift_JIS CSV, keeping only rows whose first
' field matches that code. SetColorCode then writes each kept row's RGB values by reflection into
' the like-named Color property of a DisplaySettings.ColorIds instance. The pattern code is shared
' state: it must be set before the CSV is read, and a missing CSV resets it to the default
' pattern. Errors while reading or applying are logged under the supplied user ID instead of being
' raised.
Imports System.Data.Odbc

Imports System.Data.OleDb
Imports System.Reflection

Imports System.Drawing
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' 画面色指定クラス
''' </summary>
''' <remarks></remarks>
Public Class DisplayColor
    ''' <summary>
    ''' カラーパターン
    ''' </summary>
    ''' <remarks></remarks>
    Enum ColorPattern
        ''' <summary>
        ''' Def (0) is chosen when no pattern code is given and when the CSV file is missing;
        ''' Classic follows as 1.
        ''' </summary>
        Def = 0
        Classic
    End Enum

    ''' <summary>
    ''' CSVファイルの格納パス
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CSV_RESOURCE_PATH As String = "resources"
    ''' <summary>
    ''' CSVファイル
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CSV_RESOURCE_NAME As String = "display_color.csv"
    ''' <summary>
    ''' 区切り文字
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CSV_DELIMITERS As Char = ","c

    ''' <summary>
    ''' ヘッダー部 PropertyName 名称
    ''' </summary>
    ''' <remarks></remarks>
    Private Const HEADER_NAME As String = "property_name"

    ''' <summary>
    ''' ヘッダー部 色（赤） 名称
    ''' </summary>
    ''' <remarks></remarks>
    Private Const HEADER_RED As String = "red"
    ''' <summary>
    ''' ヘッダー部 色（緑） 名称
    ''' </summary>
    ''' <remarks></remarks>
    Private Const HEADER_GREEN As String = "green"
    ''' <summary>
    ''' ヘッダー部 色（青） 名称
    ''' </summary>
    ''' <remarks></remarks>
    Private Const HEADER_BLUE As String = "blue"

    ''' <summary>
    ''' 画面色設定
    ''' </summary>
    ''' <param name="KanriUserId">管理ユーザID</param>
    ''' <param name="ColorPatternCode">パターンコード</param>
    ''' <remarks>csvファイルよりカラーコードを取得し、画面色を設定する</remarks>
    Public Shared Sub SetDisplayColor(KanriUserId As String, ColorPatternCode As String)

        Dim dtContainter As DataTable = Nothing

        'パターンコード設定
        If ColorPatternCode = String.Empty Then
            ' An empty code selects the default pattern.
            DisplaySettings.color_pattern_code = ColorPattern.Def
        Else
            ' This runs outside the Try, so a non-numeric code such as "A" raises to the caller
            ' instead of being logged.
            DisplaySettings.color_pattern_code = Integer.Parse(ColorPatternCode)

        End If
        'csvファイル読み込み
        Try
            'csvファイル読み込み・取得
            dtContainter = GetDisplayColorCsv(KanriUserId)

            'データテーブルの情報をリフレクションにてColorIdClassに設定
            SetColorCode(dtContainter)

        Catch ex As Exception
            ' Any failure in finding, reading or applying the file ends here and is not rethrown,
            ' so the caller gets no sign that colours were not applied.
            Logger.AppLog.Error("UTL2BF01", KanriUserId, "画面カラーの設定 例外:" & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' 画面色設定CSVファイルの取得
    ''' </summary>
    ''' <param name="KanriUserId">管理ユーザID</param>
    ''' <returns>DataTable画面色設定データテーブル</returns>
    ''' <remarks>csvファイルよりカラーコードを取得し、データテーブルを取得する</remarks>
    Private Shared Function GetDisplayColorCsv(KanriUserId As String) As DataTable

        ' 画面色設定用csv読み込み パス
        Dim CsvFile As String = String.Empty
        ' csv読み込み行データ配列
        Dim Csvrow As String() = Nothing
        ' 取得したcsvのコピー用データテーブル
        Dim dtContainer As New DataTable
        ' データテーブル行オブジェクト
        Dim dtNewRow As DataRow = Nothing


        ' The CSV is looked up one level above the directory holding this assembly: an assembly in
        ' D\bin gives D\resources\display_color.csv.
        Try

            'CSVファイル
            CsvFile = String.Format("{0}\{1}\{2}", _
                                    System.IO.Directory.GetParent(Reflection.Assembly.GetExecutingAssembly.Location).Parent.FullName, _
                                    CSV_RESOURCE_PATH, _
                                    CSV_RESOURCE_NAME)

            'ファイルが存在するかチェック
            If File.Exists(CsvFile) = False Then
                ' CSVファイルがない場合デフォルトカラーを表示(0)
                DisplaySettings.color_pattern_code = ColorPattern.Def
                ' The pattern code is reset to Def before throwing, and the exception then reaches
                ' SetDisplayColor's Catch.
                Throw New Exception(String.Format("ファイルが存在しません：{0}", CsvFile))

            End If

            'CSVファイルを開く
            Using parser As New TextFieldParser(CsvFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
                ' Fields are split on commas with surrounding whitespace trimmed, so a field
                ' written as " 255" later parses as 255.
                parser.TextFieldType = FieldType.Delimited
                parser.Delimiters = {CSV_DELIMITERS}
                parser.TrimWhiteSpace = True


                ' Each record gets its own Try, so a bad line is logged at debug level and skipped
                ' without stopping the read. Expected layout: field 0 is the pattern code, field 2
                ' the property name, and fields 3 to 5 red, green and blue.
                While (Not parser.EndOfData)
                    Try
                        'CSVファイルから1行を読み込む
                        Csvrow = parser.ReadFields

                        'ヘッダー部の名称を設定
                        If Csvrow(2).Equals(HEADER_NAME) = True Then
                            ' The header row is found by its third field and defines four string
                            ' columns. Pattern rows placed before the header fail on the missing
                            ' columns and are skipped. A second header fails on the duplicate
                            ' column names.
                            dtContainer.Columns.Add(HEADER_NAME)
                            dtContainer.Columns.Add(HEADER_RED)
                            dtContainer.Columns.Add(HEADER_GREEN)
                            dtContainer.Columns.Add(HEADER_BLUE)
                        End If

                        ' 抽出対象のカラムパターンコードと一致した場合
                        If Csvrow(0).Equals(DisplaySettings.color_pattern_code.ToString()) = True Then
                            ' Only rows whose first field equals the current pattern code as text
                            ' are kept. A row with fewer than six fields throws on indexing and is
                            ' skipped.
                            dtNewRow = dtContainer.NewRow()
                            ' 取得した設定を行に追加する。
                            dtNewRow(HEADER_NAME) = Csvrow(2)
                            dtNewRow(HEADER_RED) = Csvrow(3)
                            dtNewRow(HEADER_GREEN) = Csvrow(4)
                            dtNewRow(HEADER_BLUE) = Csvrow(5)

                            dtContainer.Rows.Add(dtNewRow)
                        End If


                    Catch ex As Exception
                        Logger.AppLog.Debug("UTL2BF01", KanriUserId, _
                                                     String.Format("CSVファイルの読み込み中にエラーが発生しました:{0}", CsvFile))
                    End Try
                End While
            End Using

            ' Marks the collected rows as unchanged before the table is copied.
            dtContainer.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            dtNewRow = Nothing
        End Try

        ' The caller receives a copy of the table, both schema and rows.
        Return dtContainer.Copy()

    End Function

    ''' <summary>
    ''' DataTableより取得した色情報をColorIdsに設定する
    ''' </summary>
    ''' <param name="dtColor">DataTable色設定データテーブル</param>
    ''' <remarks>DataTableより取得した色情報をColorIdsのプロパティに設定する</remarks>
    Private Shared Sub SetColorCode(dtColor As DataTable)

        Dim paramType As Type = Nothing
        Dim paramTypeInstance As Object = Nothing
        Dim paramPropInfo As Reflection.PropertyInfo = Nothing

        ' Rows are matched to ColorIds properties by name through reflection. A name with no
        ' matching public property is skipped silently.
        Try
            ' Reflection対象の型を取得する
            paramType = GetType(DisplaySettings.ColorIds)

            'Reflection対象のインスタンスを作成する
            paramTypeInstance = Activator.CreateInstance(paramType)

            'ColorIdクラスに格納している各Cuid(カラーコードに変換)にDataTableに格納している
            'カラーコードを設定する(罫線色、入力エリア文字色も設定する)



            For Each dr As DataRow In dtColor.Rows

                'Reflection対象のプロパティ
                paramPropInfo = paramType.GetProperty(dr(HEADER_NAME).ToString)

                'Reflectionにて、DataTableの値をColorIdsに設定する
                If paramPropInfo IsNot Nothing Then

                    ' The red, green and blue strings are parsed and combined with full opacity:
                    ' 255, 128 and 0 give Color.FromArgb(255, 128, 0) with alpha 255. A
                    ' non-integer, or a value outside 0 to 255, throws and ends the loop, so later
                    ' rows are not applied.
                    paramPropInfo.SetValue(paramTypeInstance, Color.FromArgb(Integer.Parse(dr.Item(HEADER_RED).ToString), _
                                                                             Integer.Parse(dr.Item(HEADER_GREEN).ToString), _
                                                                             Integer.Parse(dr.Item(HEADER_BLUE).ToString)), Nothing)
                End If

            Next


        Catch ex As Exception
            Throw ex
        Finally
            paramType = Nothing
            paramTypeInstance = Nothing
            paramPropInfo = Nothing
        End Try

    End Sub

End Class
