' Acts as a SOAP client for a remote service with six operations: two that return module lists as
' DataSets, one that downloads a module as bytes, two that read and update a total version string,
' and one that selects a hash id. Each operation has a blocking function that calls Invoke and
' casts the first element of the response array. It also has a pair of async overloads that call
' InvokeAsync with a callback created on first use; that callback wraps the outcome in a typed
' event-args object and raises the matching Completed event. The shadowed Url and
' UseDefaultCredentials properties share the useDefaultCredentialsSetExplicitly flag. Default
' credentials that were switched on automatically for a localhost endpoint are switched off again
' when the URL moves to a non-local host. The event-args classes keep the raw result array and
' only hand out Result after checking for an error or cancellation.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ProgramMaintenanceWebService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ProgramMaintenanceSoap", [Namespace]:="https://saas.example/")>  _
    Public Class ProgramMaintenance
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation, stay Nothing until that operation's first async
        ''' call and are reused for every later call.
        ''' </summary>
        Private FindRecentModuleListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FindRecentPgmModuleListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DownloadModuleOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FindRecentTotalVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpdateTotalVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SelectHashIdOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller chooses credentials through the UseDefaultCredentials property, or
        ''' once the constructor finds a non-local URL. False only when the constructor enabled
        ''' default credentials by itself for a localhost URL.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter, but MyBase.Url is still Nothing here.
            ' IsLocalFileSystemWebService therefore returns False for the old URL, and the
            ' credential reset in the setter cannot fire during construction.
            Me.Url = My.MySettings.Default.UTL3AS01_localhost_ProgramMaintenance
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment uses the shadowed setter, which also sets
                ' useDefaultCredentialsSetExplicitly to True.
                Me.UseDefaultCredentials = true
                ' Must come after the assignment above, which set the flag to True. Resetting it
                ' records the credentials as an automatic choice, so a later move to a remote URL
                ' may undo it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any non-local URL marks the credentials as explicit, so later Url changes never
                ' touch UseDefaultCredentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that pointing the proxy away from a localhost endpoint also
        ''' drops default credentials that were turned on automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions are needed. The current URL must be local, the credentials
                ' must not have been set by the caller, and the new URL must not be local. A move
                ' from one localhost port to another keeps the credentials.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes through MyBase, so the flag stays False and the credentials are not
                    ' recorded as a caller choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned only after the check, because the check must look at the old URL still
                ' held in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so any assignment by the caller is remembered, which stops the
        ''' Url setter from overriding it later.
        ''' </summary>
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
        Public Event FindRecentModuleListCompleted As FindRecentModuleListCompletedEventHandler
        
        '''<remarks/>
        Public Event FindRecentPgmModuleListCompleted As FindRecentPgmModuleListCompletedEventHandler
        
        '''<remarks/>
        Public Event DownloadModuleCompleted As DownloadModuleCompletedEventHandler
        
        '''<remarks/>
        Public Event FindRecentTotalVersionCompleted As FindRecentTotalVersionCompletedEventHandler
        
        '''<remarks/>
        Public Event UpdateTotalVersionCompleted As UpdateTotalVersionCompletedEventHandler
        
        '''<remarks/>
        Public Event SelectHashIdCompleted As SelectHashIdCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://saas.example/FindRecentModuleList", RequestNamespace:="https://saas.example/", ResponseNamespace:="https://saas.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FindRecentModuleList() As System.Data.DataSet
            ' The empty argument array matches the operation having no request parameters. Element
            ' 0 of the response holds the return value, which is cast to a DataSet.
            Dim results() As Object = Me.Invoke("FindRecentModuleList", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FindRecentModuleListAsync()
            ' Passes Nothing as userState. Any event raised for this call will carry Nothing in
            ' UserState.
            Me.FindRecentModuleListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FindRecentModuleListAsync(ByVal userState As Object)
            ' Creating the delegate once and keeping it in the field avoids building a new
            ' callback on every call.
            If (Me.FindRecentModuleListOperationCompleted Is Nothing) Then
                Me.FindRecentModuleListOperationCompleted = AddressOf Me.OnFindRecentModuleListOperationCompleted
            End If
            ' Returns without waiting. The outcome arrives later through
            ' OnFindRecentModuleListOperationCompleted with the same userState.
            Me.InvokeAsync("FindRecentModuleList", New Object(-1) {}, Me.FindRecentModuleListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the async call ends, whether it succeeded, failed or was cancelled. It
        ''' receives the outcome as an untyped argument.
        ''' </summary>
        Private Sub OnFindRecentModuleListOperationCompleted(ByVal arg As Object)
            ' FindRecentModuleListCompletedEvent is the hidden backing field Visual Basic creates
            ' for the event. When nothing is subscribed, the outcome is dropped silently.
            If (Not (Me.FindRecentModuleListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState come from the base arguments unchanged; Results
                ' is kept so Result can be read later.
                RaiseEvent FindRecentModuleListCompleted(Me, New FindRecentModuleListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://saas.example/FindRecentPgmModuleList", RequestNamespace:="https://saas.example/", ResponseNamespace:="https://saas.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FindRecentPgmModuleList() As System.Data.DataSet
            ' Same pattern as FindRecentModuleList: no request parameters, and the first response
            ' element is cast to a DataSet.
            Dim results() As Object = Me.Invoke("FindRecentPgmModuleList", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FindRecentPgmModuleListAsync()
            Me.FindRecentPgmModuleListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FindRecentPgmModuleListAsync(ByVal userState As Object)
            ' Lazily creates the callback for this operation only; each operation has its own
            ' field.
            If (Me.FindRecentPgmModuleListOperationCompleted Is Nothing) Then
                Me.FindRecentPgmModuleListOperationCompleted = AddressOf Me.OnFindRecentPgmModuleListOperationCompleted
            End If
            Me.InvokeAsync("FindRecentPgmModuleList", New Object(-1) {}, Me.FindRecentPgmModuleListOperationCompleted, userState)
        End Sub
        
        Private Sub OnFindRecentPgmModuleListOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the result of this call is discarded.
            If (Not (Me.FindRecentPgmModuleListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FindRecentPgmModuleListCompleted(Me, New FindRecentPgmModuleListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://saas.example/DownloadModule", RequestNamespace:="https://saas.example/", ResponseNamespace:="https://saas.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DownloadModule(ByVal fileId As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' fileId is the only request parameter. The return element is declared as
            ' base64Binary, so the XML text is decoded into a Byte array before the cast.
            Dim results() As Object = Me.Invoke("DownloadModule", New Object() {fileId})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub DownloadModuleAsync(ByVal fileId As String)
            ' Forwards with a Nothing userState.
            Me.DownloadModuleAsync(fileId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DownloadModuleAsync(ByVal fileId As String, ByVal userState As Object)
            If (Me.DownloadModuleOperationCompleted Is Nothing) Then
                Me.DownloadModuleOperationCompleted = AddressOf Me.OnDownloadModuleOperationCompleted
            End If
            ' The argument array order must match the service parameter order, here only fileId.
            Me.InvokeAsync("DownloadModule", New Object() {fileId}, Me.DownloadModuleOperationCompleted, userState)
        End Sub
        
        Private Sub OnDownloadModuleOperationCompleted(ByVal arg As Object)
            ' Raises DownloadModuleCompleted only when a handler is subscribed.
            If (Not (Me.DownloadModuleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DownloadModuleCompleted(Me, New DownloadModuleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://saas.example/FindRecentTotalVersion", RequestNamespace:="https://saas.example/", ResponseNamespace:="https://saas.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FindRecentTotalVersion() As String
            ' The response element is cast to String; an absent value comes back as Nothing.
            Dim results() As Object = Me.Invoke("FindRecentTotalVersion", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FindRecentTotalVersionAsync()
            Me.FindRecentTotalVersionAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FindRecentTotalVersionAsync(ByVal userState As Object)
            ' Callback created on the first call and reused afterwards.
            If (Me.FindRecentTotalVersionOperationCompleted Is Nothing) Then
                Me.FindRecentTotalVersionOperationCompleted = AddressOf Me.OnFindRecentTotalVersionOperationCompleted
            End If
            Me.InvokeAsync("FindRecentTotalVersion", New Object(-1) {}, Me.FindRecentTotalVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnFindRecentTotalVersionOperationCompleted(ByVal arg As Object)
            ' The outcome is ignored when FindRecentTotalVersionCompleted has no handlers.
            If (Not (Me.FindRecentTotalVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FindRecentTotalVersionCompleted(Me, New FindRecentTotalVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://saas.example/UpdateTotalVersion", RequestNamespace:="https://saas.example/", ResponseNamespace:="https://saas.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateTotalVersion(ByVal pcKobetsuLicenceId As String, ByVal recentTotalVer As String) As Integer
            ' The two arguments are sent in this order, licence id first, then the version.
            ' Because Invoke returns Objects, CType of a Nothing element to Integer yields 0 in
            ' Visual Basic.
            Dim results() As Object = Me.Invoke("UpdateTotalVersion", New Object() {pcKobetsuLicenceId, recentTotalVer})
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateTotalVersionAsync(ByVal pcKobetsuLicenceId As String, ByVal recentTotalVer As String)
            ' Forwards both arguments plus a Nothing userState.
            Me.UpdateTotalVersionAsync(pcKobetsuLicenceId, recentTotalVer, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateTotalVersionAsync(ByVal pcKobetsuLicenceId As String, ByVal recentTotalVer As String, ByVal userState As Object)
            If (Me.UpdateTotalVersionOperationCompleted Is Nothing) Then
                Me.UpdateTotalVersionOperationCompleted = AddressOf Me.OnUpdateTotalVersionOperationCompleted
            End If
            ' Uses the same argument order as the blocking UpdateTotalVersion.
            Me.InvokeAsync("UpdateTotalVersion", New Object() {pcKobetsuLicenceId, recentTotalVer}, Me.UpdateTotalVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateTotalVersionOperationCompleted(ByVal arg As Object)
            ' The outcome is dropped when UpdateTotalVersionCompleted has no handlers.
            If (Not (Me.UpdateTotalVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateTotalVersionCompleted(Me, New UpdateTotalVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://saas.example/SelectHashId", RequestNamespace:="https://saas.example/", ResponseNamespace:="https://saas.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SelectHashId(ByVal pcKobetsuLicenceId As String) As String
            ' Sends the licence id as the only parameter and returns the first response element as
            ' a String.
            Dim results() As Object = Me.Invoke("SelectHashId", New Object() {pcKobetsuLicenceId})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SelectHashIdAsync(ByVal pcKobetsuLicenceId As String)
            Me.SelectHashIdAsync(pcKobetsuLicenceId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SelectHashIdAsync(ByVal pcKobetsuLicenceId As String, ByVal userState As Object)
            ' Lazily creates this operation's callback.
            If (Me.SelectHashIdOperationCompleted Is Nothing) Then
                Me.SelectHashIdOperationCompleted = AddressOf Me.OnSelectHashIdOperationCompleted
            End If
            Me.InvokeAsync("SelectHashId", New Object() {pcKobetsuLicenceId}, Me.SelectHashIdOperationCompleted, userState)
        End Sub
        
        Private Sub OnSelectHashIdOperationCompleted(ByVal arg As Object)
            ' The outcome is dropped when SelectHashIdCompleted has no handlers.
            If (Not (Me.SelectHashIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SelectHashIdCompleted(Me, New SelectHashIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending async call that was started with this same userState object. Its
            ' Completed event then reports Cancelled as True.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points at a localhost service on a non-privileged port. Both the
        ''' constructor and the Url setter call it.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the empty-string instance count as not local, so an unset URL never
            ' triggers credential changes.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw. The exception then
            ' surfaces from the proxy constructor or the Url setter.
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
    Public Delegate Sub FindRecentModuleListCompletedEventHandler(ByVal sender As Object, ByVal e As FindRecentModuleListCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindRecentModuleListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw response array from the async call; element 0 is the DataSet.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, in practice the proxy's completion callback,
        ''' creates these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Throws when the call failed or was cancelled: a TargetInvocationException
                ' wrapping Error, or an InvalidOperationException. Reading Result therefore
                ' requires a successful call.
                Me.RaiseExceptionIfNecessary
                ' Reached only after the check above; returns the DataSet from the first response
                ' element.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub FindRecentPgmModuleListCompletedEventHandler(ByVal sender As Object, ByVal e As FindRecentPgmModuleListCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindRecentPgmModuleListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response array; the DataSet is element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The error, cancellation flag and user state go to the base class, which exposes them as
        ''' Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Throws instead of returning when Error is set or the call was cancelled.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub DownloadModuleCompletedEventHandler(ByVal sender As Object, ByVal e As DownloadModuleCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DownloadModuleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response array; element 0 is the decoded Byte array.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only code in this assembly can construct these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' A failed or cancelled download throws here rather than returning Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub FindRecentTotalVersionCompletedEventHandler(ByVal sender As Object, ByVal e As FindRecentTotalVersionCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FindRecentTotalVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response array; element 0 is the version string.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws when the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub UpdateTotalVersionCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateTotalVersionCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateTotalVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response array; element 0 is the boxed Integer.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws when Error is set or the call was cancelled.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element converts to 0, so a missing value looks the same as a returned
                ' 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0")>  _
    Public Delegate Sub SelectHashIdCompletedEventHandler(ByVal sender As Object, ByVal e As SelectHashIdCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SelectHashIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response array; element 0 is the hash id string.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed by the SelectHashId completion callback in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws when the call failed or was cancelled, before element 0 is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
