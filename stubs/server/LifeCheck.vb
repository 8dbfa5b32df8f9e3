' Stand-in for the life-check pages of the company's two data centres (the load balancers that
' 003 SorryStatusCheck reads): /primary/LifeCheck.ashx and /secondary/LifeCheck.ashx answer as the
' centre's row of the table "life_check" says: "open", "sorry" (the whole body is the sorry keyword)
' or "closed" (the page's BODY holds the closed keyword). The keywords are settings of the host.
Imports System.Web

Public Class LifeCheck
    Implements IHttpHandler

    Friend Shared SorryKeyword As String
    Friend Shared ClosedKeyword As String

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim centre As String = VirtualPathUtility.GetDirectory(context.Request.FilePath).Trim("/"c)
        Dim state As DataTable
        Using connection = Database.Open()
            state = Database.Query(connection, Nothing, Database.Entry("LifeCheckState"), Database.FromPairs("Centre", centre))
        End Using
        context.Response.ContentType = "text/html"
        context.Response.ContentEncoding = Text.Encoding.UTF8
        Select Case If(state.Rows.Count = 0, "open", state.Rows(0)(0).ToString())
            Case "sorry" : context.Response.Write(SorryKeyword)
            Case "closed" : context.Response.Write("<html><body>" & ClosedKeyword & "</body></html>")
            Case Else : context.Response.Write("<html><body>OPEN</body></html>")
        End Select
    End Sub

End Class
