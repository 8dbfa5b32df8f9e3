' Detects whether this application, or any other configured program, is already running. The
' TargetProcessesCount setting gives how many names to check, and TargetProcess1 through
' TargetProcessN give the names. A name equal to this assembly's name counts as a duplicate only
' when two or more processes carry it. Any other name counts as soon as one process with it
' exists. A configuration or parsing error is also reported as True.
Imports Microsoft.VisualBasic

''' <summary>
''' プロセスチェック関連クラス
''' </summary>
''' <remarks></remarks>
Public Class ProcessCheck
    Inherits ApplicationCheckBase

    ''' <summary>
    ''' Manager が多重起動されているかチェック
    ''' </summary>
    ''' <returns>True 多重起動 False 初めての起動 </returns>
    ''' <remarks></remarks>
    Public Shared Function IsMultipleExecuted() As Boolean

        'エラーフラグ
        Dim IsError As Boolean = False

        'プロセス数
        Dim psCount As Integer = 0
        Dim psName As String = String.Empty
        Dim psArry() As Process

        Dim nextKeyword As String = String.Empty

        Dim currentProcessName As String = String.Empty

        Try
            '開始ログを出力
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            currentProcessName = String.Empty

            ' アプリケーション設定ファイルからのStatus 確認用のキーワードを取得

            ' Processの数を取得
            If GetAppSettings("TargetProcessesCount", nextKeyword) = False Then
                'キーワードを取得できない場合、エラー
                Throw New Exception("コンフィグからの多重起動チェック用データ取得失敗")
            End If

            ' CInt converts the count, so "0" skips the loop and returns False, while a
            ' non-numeric value throws into the Catch. The same variable is then reused for each
            ' process name.
            For i As Integer = 1 To CInt(nextKeyword)
                ' Process名取得
                If GetAppSettings("TargetProcess" & i, nextKeyword) = False Then
                    'キーワードを取得できない場合、エラー
                    Throw New Exception("コンフィグからの多重起動チェック用データ取得失敗")
                End If
                psName = nextKeyword

                If String.IsNullOrEmpty(psName) = False Then

                    ' プロセス名（拡張子無し）に対するプロセスを取得
                    psArry = System.Diagnostics.Process.GetProcessesByName(psName)

                    ' コンフィグのProcess名取得（多重起動チェック対象プロセス）と一致した場合
                    If psArry.Length >= 1 Then

                        ' 現在のプロセス名取得
                        currentProcessName = psArry(0).ProcessName


                        ' 現在のプロセス名と自分のプロセス名が一致し、且つ、起動数が1の場合、他に起動無し
                        ' 現在のプロセス名と自分のプロセス名が一致せず、且つ、起動数が1以上（複数の同名プロセスが存在する場合あり）
                        If (currentProcessName <> My.Application.Info.AssemblyName) OrElse (psArry.Length <> 1) Then
                            'エラーとする
                            MyLoggerWrapper.LogError("既に起動中：" & currentProcessName)
                            ' Exit Function returns the True held in the function name, and the
                            ' Finally block still writes the end log.
                            IsMultipleExecuted = True
                            Exit Function

                        End If

                    End If

                End If

            Next

            IsMultipleExecuted = False

        Catch ex As Exception
            ' エラーログ
            MyLoggerWrapper.LogError("多重起動チェック時エラー：" & ex.Message)
            IsError = True

        Finally
            '終了ログ
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        ' Reached after the loop or after an exception. It is False when every name passed and
        ' True when an error was caught, so a failed check is treated like a duplicate start.
        Return IsError

    End Function

End Class
