' Defines the set of diagnostic outputs gathered into the work folder, with one WorkFile per item.
' Each instance pairs a display name with a writer delegate. The constructor overload that the
' delegate type selects decides whether the item is a text file named after it or a subfolder.
' instances collects the items by reflection, and create() writes an item unless it already exists
' or is marked ignore. Utils.initWorkFiles, createWorkFiles and createWorkZip each walk instances.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Reflection

Partial Public MustInherit Class Utils
    Public Class WorkFile
        ''' <summary>
        ''' writeOS takes a TextWriter, so this binds to the WriteWorkFile overload and becomes a
        ''' text file; items whose writers take a DirectoryInfo, such as writeCRVer, become folders.
        ''' </summary>
        Public Shared ReadOnly OS As New WorkFile("OS", AddressOf Utils.writeOS)
        Public Shared ReadOnly DotNET As New WorkFile("Microsoft .NET Framework", AddressOf Utils.writeDotNET)
        Public Shared ReadOnly CRVer As New WorkFile(ConfigReader.getConfigStr("Shouhinmei") & "全体バージョン", AddressOf writeCRVer)
        Public Shared ReadOnly CRFileVer As New WorkFile(ConfigReader.getConfigStr("Shouhinmei") & "ファイルバージョン", AddressOf writeCRFileVer)
        Public Shared ReadOnly CRAppLog As New WorkFile(ConfigReader.getConfigStr("Shouhinmei") & "アプリケーションログファイル", AddressOf writeCRAppLog)
        Public Shared ReadOnly CRSysLog As New WorkFile(ConfigReader.getConfigStr("Shouhinmei") & "システムログファイル", AddressOf writeCRSysLog)
        Public Shared ReadOnly CRMntLog As New WorkFile("プログラムメンテナンスログファイル", AddressOf writeCRMntLog)
        Public Shared ReadOnly CRConf As New WorkFile(ConfigReader.getConfigStr("Shouhinmei") & "設定", AddressOf writeCRConf)
        Public Shared ReadOnly Procs As New WorkFile("現在実行中のプロセスリスト", AddressOf writeProcs)
        Public Shared ReadOnly Apps As New WorkFile("「アプリケーションの追加と削除」の一覧", AddressOf writeApps)
        Public Shared ReadOnly EventLog As New WorkFile("イベントログ", AddressOf writeEventLog)

        ''' <summary>
        ''' Shared fields initialize in textual order, so this must stay after every WorkFile field;
        ''' placed earlier, GetValue would return Nothing for fields not yet built.
        ''' </summary>
        Public Shared ReadOnly instances As WorkFile() = getInstances()

        Public ReadOnly name As String
        Public ReadOnly file As FileSystemInfo
        ''' <summary>
        ''' When set, create() deletes the item instead of writing it, and the cleanup and zip steps
        ''' drop it.
        ''' </summary>
        Public ignore As Boolean
        Private ReadOnly write As Object

        Private Sub New(ByVal name As String, ByVal write As WriteWorkFile)
            Me.name = name
            Me.write = write
            ' The path is fixed at construction from Pathes.WorkDir, e.g. item "OS" maps to
            ' "<WorkDir>\OS.txt".
            Me.file = New FileInfo(combinePath(Utils.Pathes.WorkDir.FullName, name & ".txt"))
            Me.ignore = False
        End Sub

        Private Sub New(ByVal name As String, ByVal write As WriteWorkDir)
            Me.name = name
            Me.write = write
            Me.file = New DirectoryInfo(combinePath(Utils.Pathes.WorkDir.FullName, name))
            Me.ignore = False
        End Sub

        Public Sub create()
            Try
                file.Refresh()
                ' An item that already exists is left as it is unless ignore is set; initWorkFiles
                ' is what removes stale copies before this runs.
                If file.Exists Then
                    If ignore Then
                        file.Delete()
                    End If
                Else

                    If Not ignore Then
                        If GetType(FileInfo).IsAssignableFrom(file.GetType) Then
                            Using out As TextWriter = New StreamWriter(file.FullName, False, Encoding.Default)
                                Try
                                    DirectCast(write, WriteWorkFile).Invoke(out)
                                    ' Every text item ends with a blank line after the writer's
                                    ' output.
                                    out.WriteLine()
                                    out.Flush()
                                Finally
                                    out.Close()
                                End Try
                            End Using
                        ElseIf GetType(DirectoryInfo).IsAssignableFrom(file.GetType) Then
                            Dim dir As DirectoryInfo = DirectCast(file, DirectoryInfo)
                            ' The folder is created before the writer runs, so writers only have
                            ' to copy files into it.
                            dir.Create()
                            DirectCast(write, WriteWorkDir).Invoke(dir)
                        End If
                    End If

                End If
            Catch ex As Exception
                ' Any failure, including an exception from a writer, shows the item name with the
                ' error and asks the application to exit.
                Utils.showErrorAndExit(String.Format("{0}情報の取得に失敗しました。" & vbNewLine _
                                                     & "【エラー情報】{1}", name, ex.Message))
            End Try
        End Sub

        Private Shared Function getInstances() As WorkFile()
            Dim cls As Type = MethodBase.GetCurrentMethod.DeclaringType
            Dim list As New ArrayList
            ' GetFields with no binding flags returns only public fields. The instances array is
            ' excluded because its type is WorkFile(), not WorkFile. Reflection does not promise
            ' declaration order, so this code does not fix the order in which items are processed.
            For Each field As FieldInfo In cls.GetFields
                If field.IsStatic AndAlso cls.IsAssignableFrom(field.FieldType) Then
                    list.Add(field.GetValue(Nothing))
                End If
            Next
            Return DirectCast(list.ToArray(cls), WorkFile())
        End Function
    End Class
End Class
