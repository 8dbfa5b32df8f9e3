Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DataAccessService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DataAccessServiceSoap", [Namespace]:="https://saas.dranolix.jp/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Object()()))>  _
    Partial Public Class DataAccessService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private DoAccessOperationCompleted As System.Threading.SendOrPostCallback
        
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = "http://localhost/dir00/DataAccessService.asmx"
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event DoAccessCompleted As DoAccessCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://saas.dranolix.jp/DoAccess", RequestNamespace:="https://saas.dranolix.jp/", ResponseNamespace:="https://saas.dranolix.jp/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DoAccess(ByVal ProcType As Integer, ByVal SessionID As String, ByVal SqlID() As String, <System.Xml.Serialization.XmlArrayItemAttribute("ArrayOfAnyType"), System.Xml.Serialization.XmlArrayItemAttribute(NestingLevel:=1)> ByVal SqlArgs()() As Object, ByVal NamedParams As System.Data.DataSet) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("DoAccess", New Object() {ProcType, SessionID, SqlID, SqlArgs, NamedParams})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DoAccessAsync(ByVal ProcType As Integer, ByVal SessionID As String, ByVal SqlID() As String, ByVal SqlArgs()() As Object, ByVal NamedParams As System.Data.DataSet)
            Me.DoAccessAsync(ProcType, SessionID, SqlID, SqlArgs, NamedParams, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DoAccessAsync(ByVal ProcType As Integer, ByVal SessionID As String, ByVal SqlID() As String, ByVal SqlArgs()() As Object, ByVal NamedParams As System.Data.DataSet, ByVal userState As Object)
            If (Me.DoAccessOperationCompleted Is Nothing) Then
                Me.DoAccessOperationCompleted = AddressOf Me.OnDoAccessOperationCompleted
            End If
            Me.InvokeAsync("DoAccess", New Object() {ProcType, SessionID, SqlID, SqlArgs, NamedParams}, Me.DoAccessOperationCompleted, userState)
        End Sub
        
        Private Sub OnDoAccessOperationCompleted(ByVal arg As Object)
            If (Not (Me.DoAccessCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DoAccessCompleted(Me, New DoAccessCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub DoAccessCompletedEventHandler(ByVal sender As Object, ByVal e As DoAccessCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DoAccessCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
End Namespace
