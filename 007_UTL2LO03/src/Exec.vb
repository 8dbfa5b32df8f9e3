' Writes leveled log lines to a single Shift_JIS text file whose settings come from appSettings,
' and rolls that file over to numbered backups once it reaches a size limit. The constructor reads
' the settings and works out the level flags and write mode. Every IsXxxEnabled getter stays False
' until Configure() has read the environment variables, put them into the file-name placeholders
' and set IsConfigured, so log calls made before that write nothing. Configure(IDictionary) can be
' called first to put those variables into the process environment. Each log call runs
' LogRotation, formats the line with LogFormat, then opens, writes and closes the file, and every
' failure is rethrown to the caller.
Imports System.Configuration
Imports System.IO

Public Class Exec

    ''' <summary>
    ''' Throws when LogWriteMode is neither append nor overwrite, because setLogWriteMode runs here.
    ''' IsConfigured is cleared first, so the level flags that InitialSetting sets stay hidden until
    ''' Configure().
    ''' </summary>
    Sub New()
        Me.IsConfigured = False
        LoadConfig()
        InitialSetting()
    End Sub

    ''' <summary>
    ''' Raw LogWriteMode setting. Only the exact lower-case values append and overwrite are
    ''' accepted.
    ''' </summary>
    Private tmpLogWriteMode As String
    ''' <summary>
    ''' True opens the file for appending. False makes every write truncate the file, so only the
    ''' last line written survives.
    ''' </summary>
    Private LogWriteMode As Boolean
    ''' <summary>
    ''' Starts as the appSettings template and may hold the ${DRANOLIX_Logfile_SavePath} and
    ''' ${DRANOLIX_LICENSE_ID} placeholders until Configure() replaces them. Rotation also uses it
    ''' as the prefix for finding and naming backups.
    ''' </summary>
    Private LogFileName As String
    ''' <summary>
    ''' Composite format string: {0} is the timestamp, {1} the upper-case level name and {2} the
    ''' message.
    ''' </summary>
    Private LogFormat As String
    Private LogOutPutLevel As String
    ''' <summary>
    ''' Highest backup number kept. It is parsed as an Integer where it is used, so it must be a
    ''' whole number.
    ''' </summary>
    Private MaxSizeRollBackups As String
    ''' <summary>
    ''' Size limit text such as 10MB, turned into bytes by ConvByte.
    ''' </summary>
    Private MaximumFileSize As String
    '環境変数参照パターン
    Private DRANOLIX_Logfile_SavePath As String
    Private DRANOLIX_LICENSE_ID As String
    ''' <summary>
    ''' Set only by Configure(), and every one of the five IsXxxEnabled getters requires it.
    ''' </summary>
    Private IsConfigured As Boolean

    ''' <summary>
    ''' The member names are also the accepted LogLevel setting values and, upper-cased, the level
    ''' text written into each line. None matches no case in Setloglevel, so it turns every level
    ''' off.
    ''' </summary>
    Public Enum LogLevel
        Debug
        Info
        Warn
        [Error]
        Fatal
        None
    End Enum

    ''' <summary>
    ''' Settings are read only here in the constructor, and a missing key comes back as Nothing.
    ''' </summary>
    Private Sub LoadConfig()

        LogOutPutLevel = ConfigurationManager.AppSettings("LogLevel")
        LogFormat = ConfigurationManager.AppSettings("LogFormat")
        tmpLogWriteMode = ConfigurationManager.AppSettings("LogWriteMode")
        LogFileName = ConfigurationManager.AppSettings("LogFileName")
        MaximumFileSize = ConfigurationManager.AppSettings("maximumFileSize")
        MaxSizeRollBackups = ConfigurationManager.AppSettings("maxSizeRollBackups")

    End Sub

    Private Sub InitialSetting()
        Setloglevel(LogOutPutLevel)
        setLogWriteMode()
    End Sub

    ''' <summary>
    ''' Each level turns on itself and every more severe level. For example, Warn enables Warn,
    ''' Error and Fatal, while Debug and Info stay off. All flags are cleared first, so a value that
    ''' matches no name turns logging off entirely; this covers None, a missing setting, or
    ''' different casing, since the comparison is case-sensitive.
    ''' </summary>
    Private Sub Setloglevel(ByVal stloglevel As String)

        IsDebugEnabled = False
        IsInfoEnabled = False
        IsWarnEnabled = False
        IsErrorEnabled = False
        IsFatalEnabled = False

        Select Case stloglevel
            Case LogLevel.Fatal.ToString()
                IsFatalEnabled = True
            Case LogLevel.Error.ToString()
                IsErrorEnabled = True
                IsFatalEnabled = True
            Case LogLevel.Warn.ToString()
                IsWarnEnabled = True
                IsErrorEnabled = True
                IsFatalEnabled = True
            Case LogLevel.Info.ToString()
                IsInfoEnabled = True
                IsWarnEnabled = True
                IsErrorEnabled = True
                IsFatalEnabled = True
            Case LogLevel.Debug.ToString()
                IsDebugEnabled = True
                IsInfoEnabled = True
                IsWarnEnabled = True
                IsErrorEnabled = True
                IsFatalEnabled = True
            Case Else
        End Select


    End Sub

    Public Sub setLogWriteMode()
        '環境変数の中身を判定してブール値に変換
        '書き込みモードはAppendかOverwireの二択
        Try
            ' The comparison is case-sensitive, so Append or a missing setting reaches the Throw.
            ' The Catch only rethrows.
            If tmpLogWriteMode = "append" Then
                LogWriteMode = True
            ElseIf tmpLogWriteMode = "overwrite" Then
                LogWriteMode = False
            Else
                Throw New Exception("ログ書き込みモードの設定に誤りがあります。")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rotation runs before the line is built, so the size check sees the file as it was before
    ''' this write.
    ''' </summary>
    Public Sub Debug(ByVal message As String, Optional ByVal except As Exception = Nothing)
        If Me.IsDebugEnabled Then
            Dim le As DateTime = Nothing
            Dim LogLine As String = Nothing
            Try
                LogRotation()

                le = DateTime.Now
                ' When an exception is passed, its ToString text follows the message on a new line
                ' inside placeholder {2}.
                If except Is Nothing Then
                    LogLine = String.Format(LogFormat, le, LogLevel.Debug.ToString().ToUpper(), message)
                Else
                    LogLine = String.Format(LogFormat, le, LogLevel.Debug.ToString().ToUpper(), message & vbCrLf & except.ToString())
                End If

                ' The writer opens LogFileName only after LogRotation may have renamed the full
                ' file away, so after a rollover this write starts a fresh file.
                Using sw As New StreamWriter(LogFileName, LogWriteMode, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.WriteLine(LogLine)
                End Using

            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same steps as Debug, enabled when LogLevel is Info or Debug.
    ''' </summary>
    Public Sub Info(ByVal message As String, Optional ByVal except As Exception = Nothing)
        If Me.IsInfoEnabled Then
            Dim le As DateTime = Nothing
            Dim LogLine As String = Nothing
            Try
                'ロギング
                LogRotation()

                le = DateTime.Now
                If except Is Nothing Then
                    LogLine = String.Format(LogFormat, le, LogLevel.Info.ToString().ToUpper(), message)
                Else
                    LogLine = String.Format(LogFormat, le, LogLevel.Info.ToString().ToUpper(), message & vbCrLf & except.ToString())
                End If

                Using sw As New StreamWriter(LogFileName, LogWriteMode, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.WriteLine(LogLine)
                End Using

            Catch ex As Exception

                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same steps as Debug, enabled when LogLevel is Warn, Info or Debug.
    ''' </summary>
    Public Sub Warn(ByVal message As String, Optional ByVal except As Exception = Nothing)
        If Me.IsWarnEnabled Then
            Dim le As DateTime = Nothing
            Dim LogLine As String = Nothing
            Try
                'ロギング
                LogRotation()

                le = DateTime.Now
                If except Is Nothing Then
                    LogLine = String.Format(LogFormat, le, LogLevel.Warn.ToString().ToUpper(), message)
                Else
                    LogLine = String.Format(LogFormat, le, LogLevel.Warn.ToString().ToUpper(), message & vbCrLf & except.ToString())
                End If

                Using sw As New StreamWriter(LogFileName, LogWriteMode, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.WriteLine(LogLine)
                End Using

            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same steps as Debug, enabled when LogLevel is Error, Warn, Info or Debug.
    ''' </summary>
    Public Sub [Error](ByVal message As String, Optional ByVal except As Exception = Nothing)
        If Me.IsErrorEnabled Then
            Dim le As DateTime = Nothing
            Dim LogLine As String = Nothing
            Try
                ' ロギング
                LogRotation()

                le = DateTime.Now
                If except Is Nothing Then
                    LogLine = String.Format(LogFormat, le, LogLevel.[Error].ToString().ToUpper(), message)
                Else
                    LogLine = String.Format(LogFormat, le, LogLevel.[Error].ToString().ToUpper(), message & vbCrLf & except.ToString())
                End If

                Using sw As New StreamWriter(LogFileName, LogWriteMode, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.WriteLine(LogLine)
                End Using

            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same steps as Debug, enabled by any of the five level names.
    ''' </summary>
    Public Sub Fatal(ByVal message As String, Optional ByVal except As Exception = Nothing)
        If Me.IsFatalEnabled Then
            Dim le As DateTime = Nothing
            Dim LogLine As String = Nothing
            Try
                ' ロギング
                LogRotation()

                le = DateTime.Now
                If except Is Nothing Then
                    LogLine = String.Format(LogFormat, le, LogLevel.Fatal.ToString().ToUpper(), message)
                Else
                    LogLine = String.Format(LogFormat, le, LogLevel.Fatal.ToString().ToUpper(), message & vbCrLf & except.ToString())
                End If

                Using sw As New StreamWriter(LogFileName, LogWriteMode, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.WriteLine(LogLine)
                End Using

            Catch ex As Exception
                Throw
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Copies each key and value into the process environment so that a later Configure() can read
    ''' them. This overload does not set IsConfigured.
    ''' </summary>
    Public Sub Configure(ByVal EnvVars As IDictionary)
        Try
            SetEnvVars(EnvVars) 'ここで環境変数セット
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub SetEnvVars(ByVal EnvVars As IDictionary)
        Try
            If Not EnvVars Is Nothing Then
                For Each EnvVar As Object In EnvVars.Keys
                    ' Both key and value go through ToString, so a Nothing value throws here. A
                    ' Nothing dictionary is skipped entirely.
                    Environment.SetEnvironmentVariable(EnvVar.ToString(), EnvVars(EnvVar).ToString())
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Must run after construction before anything is logged. The placeholders are replaced in
    ''' LogFileName itself, so a second call finds none left and keeps the first result.
    ''' </summary>
    Public Sub Configure()
        Try

            getenv() '環境変数から設定値取得
            '書き込み先フォルダの存在チェック
            Dim tmpS As String = Path.GetDirectoryName(LogFileName.Replace("${DRANOLIX_Logfile_SavePath}", DRANOLIX_Logfile_SavePath))
            ' Creates the log folder before the first write. CreateDirectory also builds any
            ' missing parent folders.
            If Not Directory.Exists(tmpS) Then
                Directory.CreateDirectory(tmpS)
            End If
            LogFileName = LogFileName.Replace("${DRANOLIX_Logfile_SavePath}", DRANOLIX_Logfile_SavePath)
            LogFileName = LogFileName.Replace("${DRANOLIX_LICENSE_ID}", DRANOLIX_LICENSE_ID)
            IsConfigured = True

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Sub getenv()
        Try
            ' A variable that is not set comes back as Nothing.
            DRANOLIX_Logfile_SavePath = Environment.GetEnvironmentVariable("DRANOLIX_Logfile_SavePath")
            DRANOLIX_LICENSE_ID = Environment.GetEnvironmentVariable("DRANOLIX_LICENSE_ID")
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rolls over only when the current file has reached the limit. Example: given app.log,
    ''' app.log.1 and app.log.2 with MaxSizeRollBackups 2, app.log.2 is deleted, app.log.1 becomes
    ''' app.log.2, and app.log becomes app.log.1, leaving the next write to create a new app.log.
    ''' </summary>
    Private Sub LogRotation()
        Try
            '1.ファイル一覧取得(ソート無)
            Dim ListSort As New List(Of String)

            ' Matches every file in the log folder whose name starts with the log file name, which
            ' includes the live file and its numbered backups.
            ListSort = Directory.GetFiles(Path.GetDirectoryName(LogFileName), Path.GetFileName(LogFileName) & "*", SearchOption.TopDirectoryOnly).ToList
            '2.ファイル一覧ソート
            FileNameSort(ListSort)
            '3.サイズチェック
            ListSort.Reverse() '最後からﾌｧｲﾙ名変更。先にListSort反転

            If GetFileSize(LogFileName) >= ConvByte(MaximumFileSize) Then
                ' Deleting the backup that already has the highest allowed number keeps the shift
                ' below from going past the limit.
                If ListSort.IndexOf(LogFileName & "." & MaxSizeRollBackups) >= 0 Then
                    File.Delete(LogFileName & "." & Integer.Parse(MaxSizeRollBackups))
                    ListSort.Remove(LogFileName & "." & Integer.Parse(MaxSizeRollBackups))
                End If

                ' The list runs from the highest number down, so each file moves up only after the
                ' file above it has moved, and no rename hits an existing name.
                For Each FileName As String In ListSort

                    ' Takes the text after the last dot. For a backup this is its number; for the
                    ' live file it is the extension, which is not numeric and sends that file to
                    ' .1.
                    Dim i As String = Right(FileName, FileName.Length - InStrRev(FileName, ".")) '末尾の数値取得

                    Dim Tmp As String = Nothing

                    ' RenameFile takes a bare new name, so each file stays in its own folder.
                    Tmp = Path.GetFileName(LogFileName)

                    If IsNumeric(i) Then
                        My.Computer.FileSystem.RenameFile(FileName, Tmp & "." & (Integer.Parse(i) + 1))

                    Else
                        My.Computer.FileSystem.RenameFile(FileName, Tmp & ".1")
                    End If
                Next
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when the file does not exist, because the function then ends without a Return and
    ''' yields the Long default.
    ''' </summary>
    Public Function GetFileSize(ByVal FileFullPath As String) As Long
        Try
            If File.Exists(FileFullPath) Then
                Dim fi As New FileInfo(FileFullPath)
                Return fi.Length
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Pads the backup number to four digits so a plain string sort orders numerically, then strips
    ''' the padding again. For example, app.log.10 and app.log.2 become app.log.0010 and
    ''' app.log.0002, sort as .0002 then .0010, and come back as app.log.2 then app.log.10. The
    ''' caller's list variable is replaced by a new list.
    ''' </summary>
    Private Sub FileNameSort(ByRef FileList As List(Of String))
        '一覧の末尾の数字のゼロサプレスがないのでソートがかなり不安コード
        Dim tmpSortList01 As New List(Of String)
        Dim tmpSortList02 As New List(Of String)

        Try
            For Each item As String In FileList
                'ソート処理
                Dim tmpDirectoryName As String = System.IO.Path.GetDirectoryName(item)
                ' Each name must split on dots into two parts, or into three with a whole-number
                ' third part. A non-numeric third part makes Integer.Parse throw, and parts beyond
                ' the third are not carried over.
                Dim stmp() As String = System.Text.RegularExpressions.Regex.Split(System.IO.Path.GetFileName(item), "\.")
                If stmp.Length = 2 Then
                    tmpSortList01.Add(tmpDirectoryName & "\" & stmp(0) & "." & stmp(1))
                Else
                    tmpSortList01.Add(tmpDirectoryName & "\" & stmp(0) & "." & stmp(1) & "." & String.Format("{0:0000}", Integer.Parse(stmp(2))))
                End If
            Next

            tmpSortList01.Sort()

            For Each item As String In tmpSortList01
                'ソート解除
                Dim tmpDirectoryName As String = System.IO.Path.GetDirectoryName(item)
                Dim stmp() As String = System.Text.RegularExpressions.Regex.Split(System.IO.Path.GetFileName(item), "\.")
                If stmp.Length = 2 Then
                    tmpSortList02.Add(tmpDirectoryName & "\" & stmp(0) & "." & stmp(1))
                Else
                    tmpSortList02.Add(tmpDirectoryName & "\" & stmp(0) & "." & stmp(1) & "." & Integer.Parse(stmp(2)))
                End If
            Next

            FileList = tmpSortList02

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Parses a whole number followed by an upper-case B, KB, MB, GB or TB with no space between.
    ''' The character before the last decides the unit length. In 100B that character is the digit
    ''' 0, so the unit is B and the result is 100. In 10MB it is M, so the unit is MB and the result
    ''' is 10 × 1024 × 1024 = 10485760.
    ''' </summary>
    Public Function ConvByte(ByVal MaximumFileSize As String) As Long
        Try
            ' The number must fit in an Integer, or Integer.Parse throws.
            Dim StBuf As Integer = 0
            Dim StByteExpression As String = Nothing

            If IsNumeric(Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(MaximumFileSize, 2), 1)) Then
                StBuf = Integer.Parse(Microsoft.VisualBasic.Left(MaximumFileSize, InStr(MaximumFileSize, "B") - 1))
                StByteExpression = Microsoft.VisualBasic.Right(MaximumFileSize, 1) 'BかTB
            Else
                StBuf = Integer.Parse(Microsoft.VisualBasic.Left(MaximumFileSize, InStr(MaximumFileSize, "B") - 2))
                StByteExpression = Microsoft.VisualBasic.Right(MaximumFileSize, 2) '数字に続くKB,MBなど
            End If

            ' Any other unit falls through without a Return, so the function gives 0.
            If StByteExpression = "B" Then
                Return StBuf
            ElseIf StByteExpression = "KB" Then
                Return CLng(StBuf) * 1024
            ElseIf StByteExpression = "MB" Then
                Return CLng(StBuf) * 1024 * 1024
            ElseIf StByteExpression = "GB" Then
                ' Widening to Long before multiplying keeps, for example, 4GB (4294967296) from
                ' overflowing Integer arithmetic.
                Return CLng(StBuf) * 1024 * 1024 * 1024
            ElseIf StByteExpression = "TB" Then
                Return CLng(StBuf) * 1024 * 1024 * 1024 * 1024
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Raw level flags as Setloglevel leaves them. Callers see them only through the getters below,
    ''' which also require IsConfigured.
    ''' </summary>
    Private _IsFatalEnabled As Boolean
    Private _IsErrorEnabled As Boolean
    Private _IsWarnEnabled As Boolean
    Private _IsInfoEnabled As Boolean
    Private _IsDebugEnabled As Boolean

    ''' <summary>
    ''' The setters are public, so callers can switch a single level after construction. The getter
    ''' still returns False until Configure() has run.
    ''' </summary>
    Public Property IsFatalEnabled As Boolean
        Get
            '未初期化でも落とさない
            Return Me.IsConfigured AndAlso _IsFatalEnabled
        End Get
        Set(value As Boolean)
            _IsFatalEnabled = value
        End Set
    End Property
    Public Property IsErrorEnabled As Boolean
        Get
            '未初期化でも落とさない
            Return Me.IsConfigured AndAlso _IsErrorEnabled
        End Get
        Set(value As Boolean)
            _IsErrorEnabled = value
        End Set
    End Property
    Public Property IsWarnEnabled As Boolean
        Get
            '未初期化でも落とさない
            Return Me.IsConfigured AndAlso _IsWarnEnabled
        End Get
        Set(value As Boolean)
            _IsWarnEnabled = value
        End Set
    End Property
    Public Property IsInfoEnabled As Boolean
        Get
            '未初期化でも落とさない
            Return Me.IsConfigured AndAlso _IsInfoEnabled
        End Get
        Set(value As Boolean)
            _IsInfoEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' Gated the same way as IsFatalEnabled.
    ''' </summary>
    Public Property IsDebugEnabled As Boolean
        Get
            '未初期化でも落とさない
            Return Me.IsConfigured AndAlso _IsDebugEnabled
        End Get
        Set(value As Boolean)
            _IsDebugEnabled = value
        End Set
    End Property
End Class
