' Stand-in for the company's DataAccessService (SOAP 1.1, the namespace and the DoAccess signature of
' the clients' proxy, 009 DataAccessService/DataAccessService_wsr.Designer.vb). DoAccess runs the SQL
' of each SQL ID on the stand-in database (Database.vb); ProcType 0 opens a session, 1 closes it,
' 2 commits, 3 rolls back, 4 queries, 5 runs statements. A call without a session runs all its SQL IDs
' in one transaction of its own. The reply holds one table per SQL ID (a statement's: its count of
' changed rows) and the table "Status".
Imports System.Web.Services
Imports Mono.Data.Sqlite

<WebService(Namespace:="https://saas.dranolix.jp/")>
Public Class DataAccessService
    Inherits WebService

    Private Const PROC_OPEN As Integer = 0
    Private Const PROC_CLOSE As Integer = 1
    Private Const PROC_COMMIT As Integer = 2
    Private Const PROC_ROLLBACK As Integer = 3
    Private Const PROC_QUERY As Integer = 4
    Private Const PROC_NONQUERY As Integer = 5

    ''' <summary>A connection with its open transaction.</summary>
    Private Class DbSession
        Implements IDisposable
        Friend ReadOnly Connection As SqliteConnection = Database.Open()
        Friend Transaction As SqliteTransaction = Connection.BeginTransaction()

        Friend Sub Commit()
            Transaction.Commit()
            Transaction = Connection.BeginTransaction()
        End Sub

        Friend Sub Rollback()
            Transaction.Rollback()
            Transaction = Connection.BeginTransaction()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Transaction.Dispose()
            Connection.Dispose()
        End Sub
    End Class

    Private Shared ReadOnly Sessions As New Dictionary(Of String, DbSession)

    <WebMethod()>
    Public Function DoAccess(ByVal ProcType As Integer, ByVal SessionID As String, ByVal SqlID() As String,
                             ByVal SqlArgs()() As Object, ByVal NamedParams As DataSet) As DataSet
        Dim result As New DataSet("Result")
        Dim own As Boolean = String.IsNullOrEmpty(SessionID) AndAlso ProcType <> PROC_OPEN
        Dim replyId As String = SessionID
        Dim session As DbSession = Nothing
        Try
            If own Then
                session = New DbSession()
            ElseIf ProcType = PROC_OPEN Then
                session = New DbSession()
                replyId = Guid.NewGuid().ToString()
                SyncLock Sessions
                    Sessions(replyId) = session
                End SyncLock
            Else
                SyncLock Sessions
                    If Not Sessions.TryGetValue(SessionID, session) Then Throw New ArgumentException("unknown SessionID: " & SessionID)
                End SyncLock
            End If
            SyncLock session
                Select Case ProcType
                    Case PROC_OPEN
                    Case PROC_COMMIT : session.Commit()
                    Case PROC_ROLLBACK : session.Rollback()
                    Case PROC_CLOSE
                        SyncLock Sessions
                            Sessions.Remove(SessionID)
                        End SyncLock
                        session.Dispose()
                        replyId = Nothing
                    Case PROC_QUERY, PROC_NONQUERY
                        For i As Integer = 0 To SqlID.Length - 1
                            Dim entry As Database.SqlEntry = Database.Entry(SqlID(i))
                            Dim values As Func(Of String, Object) = Database.FromRow(If(NamedParams IsNot Nothing AndAlso i < NamedParams.Tables.Count, NamedParams.Tables(i), Nothing))
                            Dim table As DataTable
                            If ProcType = PROC_QUERY Then
                                table = Database.Query(session.Connection, session.Transaction, entry, values)
                            Else
                                table = New DataTable()
                                table.Columns.Add("AffectedRows", GetType(Integer))
                                table.Rows.Add(Database.Execute(session.Connection, session.Transaction, entry, values))
                            End If
                            table.TableName = "Result" & i
                            result.Tables.Add(table)
                        Next
                        If own Then session.Transaction.Commit()
                    Case Else
                        Throw New ArgumentException("unknown ProcType: " & ProcType)
                End Select
            End SyncLock
            result.Tables.Add(Status(replyId, Nothing))
        Catch ex As Exception
            result = New DataSet("Result")
            result.Tables.Add(Status(replyId, ex))
        Finally
            If own AndAlso session IsNot Nothing Then session.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>The "Status" table that DataAccessor reads: ResultCode 0, or 1 with the error.</summary>
    Private Shared Function Status(ByVal sessionId As String, ByVal ex As Exception) As DataTable
        Dim table As New DataTable("Status")
        For Each name As String In New String() {"SessionID", "ResultCode", "ErrorType", "ErrorMessage", "SQLErrorCode", "SQLErrorMessage"}
            table.Columns.Add(name, If(name = "ResultCode", GetType(Integer), GetType(String)))
        Next
        If ex Is Nothing Then
            table.Rows.Add(sessionId, 0)
        ElseIf TypeOf ex Is SqliteException Then
            table.Rows.Add(sessionId, 1, ex.GetType().FullName, ex.Message, CType(ex, SqliteException).ErrorCode.ToString(), ex.Message)
        Else
            table.Rows.Add(sessionId, 1, ex.GetType().FullName, ex.Message)
        End If
        Return table
    End Function

End Class
