Option Strict On
Option Explicit On


Namespace DataBridgeCertificater
    
    ''' <summary>
    ''' When stepping in the debugger, these members are stepped over.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DataBridgeCertificaterSoap", [Namespace]:="http://dataservice.example/")>  _
    Public Class DataBridgeCertificater
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' These hold one completion callback per operation. Each is created by its Async sub on
        ''' first use and then reused for every later call on this instance.
        ''' </summary>
        Private LoginOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the callback for GetExcludeTablesAsync. It stays Nothing until that sub first
        ''' runs, so a client used only through blocking calls never creates it.
        ''' </summary>
        Private GetExcludeTablesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for GetSynchroSchemesAsync. It is filled on first use and then always
        ''' points at OnGetSynchroSchemesOperationCompleted.
        ''' </summary>
        Private GetSynchroSchemesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for SetSchemeSynchroTypeAsync. Each operation has its own slot, so each
        ''' completion reaches its own handler and event and never another operation's.
        ''' </summary>
        Private SetSchemeSynchroTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for SetTableSynchroTypeAsync, bound to
        ''' OnSetTableSynchroTypeOperationCompleted the first time that sub runs.
        ''' </summary>
        Private SetTableSynchroTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for GetToTableInfoAsync, filled lazily like the others.
        ''' </summary>
        Private GetToTableInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for GetTableSynchroTypeAsync, filled lazily like the others.
        ''' </summary>
        Private GetTableSynchroTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for SetTableAndFieldsAsync, the async operation whose request carries a
        ''' DataSet together with four plain values.
        ''' </summary>
        Private SetTableAndFieldsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for SetTableIndexesMD5Async, filled lazily like the others.
        ''' </summary>
        Private SetTableIndexesMD5OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for GetToTableDatasMD5Async, filled lazily like the others.
        ''' </summary>
        Private GetToTableDatasMD5OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for SetToTableDatasMD5Async, filled lazily like the others.
        ''' </summary>
        Private SetToTableDatasMD5OperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for ConvertFielTypeAsync, whose only argument is a DataSet.
        ''' </summary>
        Private ConvertFielTypeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for LogoutAsync, one of the three operations that send an empty argument
        ''' array.
        ''' </summary>
        Private LogoutOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for SendEMailAsync, filled lazily like the others.
        ''' </summary>
        Private SendEMailOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for CheckProjectStatusAsync, filled lazily like the others.
        ''' </summary>
        Private CheckProjectStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for GetSynchroTable_FieldsAsync, filled lazily like the others.
        ''' </summary>
        Private GetSynchroTable_FieldsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for UpdateTimeStampAsync, whose arguments include a boxed Long.
        ''' </summary>
        Private UpdateTimeStampOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for GetVisitorIPAsync, another operation with no arguments.
        ''' </summary>
        Private GetVisitorIPOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for GetDeleteLogParamsAsync, the third operation with no arguments.
        ''' </summary>
        Private GetDeleteLogParamsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback slot for WriteLogAsync. Like every slot here it is per-instance state, so two
        ''' client instances never share callbacks or completion events.
        ''' </summary>
        Private WriteLogOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is False only while default credentials were switched on automatically for a local
        ''' URL. Any explicit set, or a non-local starting URL, makes it True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the configured endpoint and picks the starting credential mode. Once the
        ''' constructor returns, useDefaultCredentialsSetExplicitly is False only in the local-URL
        ''' branch.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, so MyBase.Url and MyBase.UseDefaultCredentials
            ' exist before the shadowed Url setter reads the old URL in the next statement.
            MyBase.New
            ' The endpoint comes from application settings, so it can be moved without a code
            ' change. It is assigned through the shadowed Url property, so the rule in that setter
            ' also applies to this first value.
            Me.Url = My.MySettings.Default.Fenvitec_Cloud_DataBrige_K3Cloud_DataBridgeCertificater_DataBridgeCertificater
            ' A local test server gets the current Windows credentials. They are marked as
            ' automatic, so moving to a remote URL later drops them again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed UseDefaultCredentials setter, and that
                ' setter also sets useDefaultCredentialsSetExplicitly to True.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote starting URL the flag is set as if the caller had chosen. Later Url
                ' changes therefore never turn default credentials on or off.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' This property uses Shadows, not Overrides. Code that holds this object as a
        ''' SoapHttpClientProtocol sets the base Url directly and skips the credential rule in this
        ''' setter.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' No separate copy of the URL is kept. The getter reads the base value, so it also
                ' sees a URL that was set through a base-class reference and so bypassed the
                ' setter below.
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are switched off only when all three conditions hold: the
                ' old URL was local, no one set UseDefaultCredentials by hand, and the new URL is
                ' not local. A value the caller chose is never overridden. The old URL is read
                ' from MyBase.Url, so this check must stay ahead of the assignment below.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' AndAlso short-circuits, so the new value is parsed only when the first two
                ' conditions hold. In that case a malformed value throws UriFormatException before
                ' this assignment, and the old URL is kept.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This property also uses Shadows. Setting it through a base-class reference does not
        ''' record the choice, so a later Url change may still clear it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base value directly, so a change made by the Url setter or through a
                ' base-class reference shows up here at once.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written before the flag is set. Even writing the same value it
                ' already had counts as an explicit choice and freezes the credential mode.
                MyBase.UseDefaultCredentials = value
                ' Once this is set, the Url setter leaves credentials alone for every URL that
                ' follows.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each Completed event fires once per async call. It is raised on the synchronisation
        ''' context that was current when the call started, which for a UI thread means the UI
        ''' thread.
        ''' </summary>
        Public Event LoginCompleted As LoginCompletedEventHandler
        
        ''' <summary>
        ''' Raised only for calls started through GetExcludeTablesAsync. The blocking
        ''' GetExcludeTables never raises it.
        ''' </summary>
        Public Event GetExcludeTablesCompleted As GetExcludeTablesCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per GetSynchroSchemesAsync call, by OnGetSynchroSchemesOperationCompleted,
        ''' and only when at least one handler is attached.
        ''' </summary>
        Public Event GetSynchroSchemesCompleted As GetSynchroSchemesCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per SetSchemeSynchroTypeAsync call. The blocking SetSchemeSynchroType
        ''' returns its result directly instead.
        ''' </summary>
        Public Event SetSchemeSynchroTypeCompleted As SetSchemeSynchroTypeCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per SetTableSynchroTypeAsync call, including calls that failed or were
        ''' cancelled.
        ''' </summary>
        Public Event SetTableSynchroTypeCompleted As SetTableSynchroTypeCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per GetToTableInfoAsync call. Handlers tell concurrent calls apart by the
        ''' userState they passed in.
        ''' </summary>
        Public Event GetToTableInfoCompleted As GetToTableInfoCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per GetTableSynchroTypeAsync call, by its own handler.
        ''' </summary>
        Public Event GetTableSynchroTypeCompleted As GetTableSynchroTypeCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per SetTableAndFieldsAsync call. Until it fires, the DataSet passed to that
        ''' call may still be in use.
        ''' </summary>
        Public Event SetTableAndFieldsCompleted As SetTableAndFieldsCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per SetTableIndexesMD5Async call, by its own handler.
        ''' </summary>
        Public Event SetTableIndexesMD5Completed As SetTableIndexesMD5CompletedEventHandler
        
        ''' <summary>
        ''' Raised once per GetToTableDatasMD5Async call, by its own handler.
        ''' </summary>
        Public Event GetToTableDatasMD5Completed As GetToTableDatasMD5CompletedEventHandler
        
        ''' <summary>
        ''' Raised once per SetToTableDatasMD5Async call, by its own handler.
        ''' </summary>
        Public Event SetToTableDatasMD5Completed As SetToTableDatasMD5CompletedEventHandler
        
        ''' <summary>
        ''' Raised once per ConvertFielTypeAsync call, by its own handler.
        ''' </summary>
        Public Event ConvertFielTypeCompleted As ConvertFielTypeCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per LogoutAsync call, by its own handler.
        ''' </summary>
        Public Event LogoutCompleted As LogoutCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per SendEMailAsync call, by its own handler.
        ''' </summary>
        Public Event SendEMailCompleted As SendEMailCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per CheckProjectStatusAsync call, by its own handler.
        ''' </summary>
        Public Event CheckProjectStatusCompleted As CheckProjectStatusCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per GetSynchroTable_FieldsAsync call, by its own handler.
        ''' </summary>
        Public Event GetSynchroTable_FieldsCompleted As GetSynchroTable_FieldsCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per UpdateTimeStampAsync call, by its own handler.
        ''' </summary>
        Public Event UpdateTimeStampCompleted As UpdateTimeStampCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per GetVisitorIPAsync call, by its own handler.
        ''' </summary>
        Public Event GetVisitorIPCompleted As GetVisitorIPCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per GetDeleteLogParamsAsync call, by its own handler.
        ''' </summary>
        Public Event GetDeleteLogParamsCompleted As GetDeleteLogParamsCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per WriteLogAsync call. Without a handler, a failed log write leaves no
        ''' trace anywhere.
        ''' </summary>
        Public Event WriteLogCompleted As WriteLogCompletedEventHandler
        
        ''' <summary>
        ''' The action URI and the request and response namespaces must match what the service
        ''' expects. With wrapped literal style, the parameter names below become the XML element
        ''' names. Renaming UserName, Password or ProjectCode therefore changes the request the
        ''' server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/Login", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(ByVal UserName As String, ByVal Password As String, ByVal ProjectCode As String) As String
            ' Invoke finds this method's SOAP description by the name string, so the string must
            ' equal the function name. The array must list the arguments in parameter order.
            Dim results() As Object = Me.Invoke("Login", New Object() {UserName, Password, ProjectCode})
            ' The single return value arrives as results(0). If the reply has no return element,
            ' this is Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState. Its call cannot be told apart from other
        ''' calls without state, either in CancelAsync or in the handler.
        ''' </summary>
        Public Overloads Sub LoginAsync(ByVal UserName As String, ByVal Password As String, ByVal ProjectCode As String)
            ' Forwards to the four-argument overload, so both forms share one code path and one
            ' callback field.
            Me.LoginAsync(UserName, Password, ProjectCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns before any network traffic completes. Several logins may be in flight at once on
        ''' the same instance, and each one later raises LoginCompleted separately.
        ''' </summary>
        Public Overloads Sub LoginAsync(ByVal UserName As String, ByVal Password As String, ByVal ProjectCode As String, ByVal userState As Object)
            ' The delegate is built on the first async login and then reused for every later one.
            If (Me.LoginOperationCompleted Is Nothing) Then
                ' AddressOf binds the callback to this instance, so the completion always raises
                ' the event on the client that started the call.
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            ' This returns at once, and the result, error or cancellation arrives through
            ' LoginCompleted. The operation name must be the blocking function's name, because
            ' that method's attributes define the message format.
            Me.InvokeAsync("Login", New Object() {UserName, Password, ProjectCode}, Me.LoginOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs when an async login finishes. If no handler is attached, the outcome,
        ''' including any error, is dropped silently.
        ''' </summary>
        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            ' LoginCompletedEvent is the hidden backing field that Visual Basic creates for the
            ' LoginCompleted event. It is Nothing while no handler is attached.
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                ' The argument is the InvokeCompletedEventArgs built by the base class, and the
                ' cast fails for any other type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged. Handlers
                ' should check Error and Cancelled before reading the result.
                RaiseEvent LoginCompleted(Me, New LoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends SoftWareID and then ProjectID as child elements of the GetExcludeTables wrapper
        ''' and returns the string the service sends back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/GetExcludeTables", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetExcludeTables(ByVal SoftWareID As String, ByVal ProjectID As String) As String
            ' Invoke blocks the calling thread until the reply arrives or the base class Timeout
            ' runs out. A SOAP fault returned by the service is thrown here as a SoapException.
            Dim results() As Object = Me.Invoke("GetExcludeTables", New Object() {SoftWareID, ProjectID})
            ' Option Strict On requires this explicit CType from Object. A Nothing element simply
            ' stays Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience form with no userState. Its completion cannot be targeted by CancelAsync
        ''' apart from other calls that also have no state.
        ''' </summary>
        Public Overloads Sub GetExcludeTablesAsync(ByVal SoftWareID As String, ByVal ProjectID As String)
            Me.GetExcludeTablesAsync(SoftWareID, ProjectID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. The SoftWareID and ProjectID values are captured in the argument array
        ''' before this sub exits.
        ''' </summary>
        Public Overloads Sub GetExcludeTablesAsync(ByVal SoftWareID As String, ByVal ProjectID As String, ByVal userState As Object)
            ' The callback is created on the first call only. Every later call reuses the same
            ' delegate, which points at the same method.
            If (Me.GetExcludeTablesOperationCompleted Is Nothing) Then
                Me.GetExcludeTablesOperationCompleted = AddressOf Me.OnGetExcludeTablesOperationCompleted
            End If
            ' The outcome arrives through GetExcludeTablesCompleted. The argument order must match
            ' the blocking function.
            Me.InvokeAsync("GetExcludeTables", New Object() {SoftWareID, ProjectID}, Me.GetExcludeTablesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when a GetExcludeTablesAsync request ends, whether it succeeded, failed or was
        ''' cancelled.
        ''' </summary>
        Private Sub OnGetExcludeTablesOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result and any error are discarded.
            If (Not (Me.GetExcludeTablesCompletedEvent) Is Nothing) Then
                ' The base class always passes an InvokeCompletedEventArgs here. The cast is
                ' needed only because the callback signature takes Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array, the error, the cancel flag and the caller's state are
                ' handed on unchanged to the typed event arguments.
                RaiseEvent GetExcludeTablesCompleted(Me, New GetExcludeTablesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a single ProjectID element and returns the service's string reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/GetSynchroSchemes", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSynchroSchemes(ByVal ProjectID As String) As String
            ' Blocks like every Invoke call here. Transport errors surface as WebException and
            ' service faults as SoapException.
            Dim results() As Object = Me.Invoke("GetSynchroSchemes", New Object() {ProjectID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetSynchroSchemesAsync(ByVal ProjectID As String)
            Me.GetSynchroSchemesAsync(ProjectID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Captures ProjectID in a one-element array and returns without waiting.
        ''' </summary>
        Public Overloads Sub GetSynchroSchemesAsync(ByVal ProjectID As String, ByVal userState As Object)
            If (Me.GetSynchroSchemesOperationCompleted Is Nothing) Then
                Me.GetSynchroSchemesOperationCompleted = AddressOf Me.OnGetSynchroSchemesOperationCompleted
            End If
            ' The outcome arrives through GetSynchroSchemesCompleted.
            Me.InvokeAsync("GetSynchroSchemes", New Object() {ProjectID}, Me.GetSynchroSchemesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Does nothing at all when no handler is attached, so an error from this call is then
        ''' lost.
        ''' </summary>
        Private Sub OnGetSynchroSchemesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSynchroSchemesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSynchroSchemesCompleted(Me, New GetSynchroSchemesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only SchemeID and returns the reply string. No other value from this client goes
        ''' into the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/SetSchemeSynchroType", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetSchemeSynchroType(ByVal SchemeID As String) As String
            ' The one-element array holds SchemeID at index 0, which matches the single parameter
            ' of the service operation.
            Dim results() As Object = Me.Invoke("SetSchemeSynchroType", New Object() {SchemeID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub SetSchemeSynchroTypeAsync(ByVal SchemeID As String)
            Me.SetSchemeSynchroTypeAsync(SchemeID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once. The completion is routed through
        ''' SetSchemeSynchroTypeOperationCompleted.
        ''' </summary>
        Public Overloads Sub SetSchemeSynchroTypeAsync(ByVal SchemeID As String, ByVal userState As Object)
            If (Me.SetSchemeSynchroTypeOperationCompleted Is Nothing) Then
                Me.SetSchemeSynchroTypeOperationCompleted = AddressOf Me.OnSetSchemeSynchroTypeOperationCompleted
            End If
            ' The outcome arrives through SetSchemeSynchroTypeCompleted.
            Me.InvokeAsync("SetSchemeSynchroType", New Object() {SchemeID}, Me.SetSchemeSynchroTypeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the base completion data in SetSchemeSynchroTypeCompletedEventArgs, but only when
        ''' a handler is listening.
        ''' </summary>
        Private Sub OnSetSchemeSynchroTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetSchemeSynchroTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetSchemeSynchroTypeCompleted(Me, New SetSchemeSynchroTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only TableID and returns the reply string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/SetTableSynchroType", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetTableSynchroType(ByVal TableID As String) As String
            ' TableID is the single element of the argument array and travels as the operation's
            ' only child element.
            Dim results() As Object = Me.Invoke("SetTableSynchroType", New Object() {TableID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub SetTableSynchroTypeAsync(ByVal TableID As String)
            Me.SetTableSynchroTypeAsync(TableID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once. TableID is captured before the sub exits.
        ''' </summary>
        Public Overloads Sub SetTableSynchroTypeAsync(ByVal TableID As String, ByVal userState As Object)
            If (Me.SetTableSynchroTypeOperationCompleted Is Nothing) Then
                Me.SetTableSynchroTypeOperationCompleted = AddressOf Me.OnSetTableSynchroTypeOperationCompleted
            End If
            ' The outcome arrives through SetTableSynchroTypeCompleted.
            Me.InvokeAsync("SetTableSynchroType", New Object() {TableID}, Me.SetTableSynchroTypeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SetTableSynchroTypeCompleted only when a handler exists. Otherwise the result is
        ''' dropped.
        ''' </summary>
        Private Sub OnSetTableSynchroTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetTableSynchroTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetTableSynchroTypeCompleted(Me, New SetTableSynchroTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends ProjectID and TableName, in that order, and returns the reply string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/GetToTableInfo", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetToTableInfo(ByVal ProjectID As String, ByVal TableName As String) As String
            ' Index 0 is ProjectID and index 1 is TableName. Swapping them would send each value
            ' under the other's element name.
            Dim results() As Object = Me.Invoke("GetToTableInfo", New Object() {ProjectID, TableName})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetToTableInfoAsync(ByVal ProjectID As String, ByVal TableName As String)
            Me.GetToTableInfoAsync(ProjectID, TableName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Captures both strings in argument order and returns without waiting for the reply.
        ''' </summary>
        Public Overloads Sub GetToTableInfoAsync(ByVal ProjectID As String, ByVal TableName As String, ByVal userState As Object)
            If (Me.GetToTableInfoOperationCompleted Is Nothing) Then
                Me.GetToTableInfoOperationCompleted = AddressOf Me.OnGetToTableInfoOperationCompleted
            End If
            ' The outcome arrives through GetToTableInfoCompleted.
            Me.InvokeAsync("GetToTableInfo", New Object() {ProjectID, TableName}, Me.GetToTableInfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles the completion of GetToTableInfoAsync and forwards the outcome to its event.
        ''' </summary>
        Private Sub OnGetToTableInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetToTableInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetToTableInfoCompleted(Me, New GetToTableInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same ProjectID and TableName pair as GetToTableInfo. The two calls differ on
        ''' the wire only by action URI and wrapper element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/GetTableSynchroType", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTableSynchroType(ByVal ProjectID As String, ByVal TableName As String) As String
            ' Blocks until the reply or the timeout. The array order again matches the parameter
            ' list.
            Dim results() As Object = Me.Invoke("GetTableSynchroType", New Object() {ProjectID, TableName})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetTableSynchroTypeAsync(ByVal ProjectID As String, ByVal TableName As String)
            Me.GetTableSynchroTypeAsync(ProjectID, TableName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once.
        ''' </summary>
        Public Overloads Sub GetTableSynchroTypeAsync(ByVal ProjectID As String, ByVal TableName As String, ByVal userState As Object)
            If (Me.GetTableSynchroTypeOperationCompleted Is Nothing) Then
                Me.GetTableSynchroTypeOperationCompleted = AddressOf Me.OnGetTableSynchroTypeOperationCompleted
            End If
            ' The outcome arrives through GetTableSynchroTypeCompleted.
            Me.InvokeAsync("GetTableSynchroType", New Object() {ProjectID, TableName}, Me.GetTableSynchroTypeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTableSynchroTypeCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnGetTableSynchroTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTableSynchroTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTableSynchroTypeCompleted(Me, New GetTableSynchroTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends five values: two strings, a DataSet, another string and an Integer. The DataSet is
        ''' written into the SOAP body by the XML serializer, so the request size grows with its
        ''' contents.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/SetTableAndFields", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetTableAndFields(ByVal ProjectID As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet, ByVal FieldsMD5 As String, ByVal TableSynchroType As Integer) As String
            ' Array positions map to parameters by index: 0 ProjectID, 1 TableName, 2 dsFrom, 3
            ' FieldsMD5, 4 TableSynchroType (boxed Integer). Reordering them would break
            ' serialization or send values under the wrong element names.
            Dim results() As Object = Me.Invoke("SetTableAndFields", New Object() {ProjectID, TableName, dsFrom, FieldsMD5, TableSynchroType})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards all five values with a Nothing userState.
        ''' </summary>
        Public Overloads Sub SetTableAndFieldsAsync(ByVal ProjectID As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet, ByVal FieldsMD5 As String, ByVal TableSynchroType As Integer)
            Me.SetTableAndFieldsAsync(ProjectID, TableName, dsFrom, FieldsMD5, TableSynchroType, Nothing)
        End Sub
        
        ''' <summary>
        ''' The DataSet is serialized when the request is sent, not when this sub is called. It
        ''' should not be changed until SetTableAndFieldsCompleted fires.
        ''' </summary>
        Public Overloads Sub SetTableAndFieldsAsync(ByVal ProjectID As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet, ByVal FieldsMD5 As String, ByVal TableSynchroType As Integer, ByVal userState As Object)
            ' Creates the callback on first use. Later calls reuse it.
            If (Me.SetTableAndFieldsOperationCompleted Is Nothing) Then
                Me.SetTableAndFieldsOperationCompleted = AddressOf Me.OnSetTableAndFieldsOperationCompleted
            End If
            ' Uses the same five-element order as the blocking call. Only a reference to the
            ' DataSet is placed in the array here.
            Me.InvokeAsync("SetTableAndFields", New Object() {ProjectID, TableName, dsFrom, FieldsMD5, TableSynchroType}, Me.SetTableAndFieldsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles the end of a SetTableAndFieldsAsync request. After this runs, that call no
        ''' longer uses the DataSet.
        ''' </summary>
        Private Sub OnSetTableAndFieldsOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetTableAndFieldsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetTableAndFieldsCompleted(Me, New SetTableAndFieldsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends ProjectID, TableName and IndexesMD5 as three string elements and returns the
        ''' reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/SetTableIndexesMD5", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetTableIndexesMD5(ByVal ProjectID As String, ByVal TableName As String, ByVal IndexesMD5 As String) As String
            ' Index 2 holds IndexesMD5. The array must follow the parameter order.
            Dim results() As Object = Me.Invoke("SetTableIndexesMD5", New Object() {ProjectID, TableName, IndexesMD5})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub SetTableIndexesMD5Async(ByVal ProjectID As String, ByVal TableName As String, ByVal IndexesMD5 As String)
            Me.SetTableIndexesMD5Async(ProjectID, TableName, IndexesMD5, Nothing)
        End Sub
        
        ''' <summary>
        ''' Captures the three strings and returns at once.
        ''' </summary>
        Public Overloads Sub SetTableIndexesMD5Async(ByVal ProjectID As String, ByVal TableName As String, ByVal IndexesMD5 As String, ByVal userState As Object)
            If (Me.SetTableIndexesMD5OperationCompleted Is Nothing) Then
                Me.SetTableIndexesMD5OperationCompleted = AddressOf Me.OnSetTableIndexesMD5OperationCompleted
            End If
            ' The outcome arrives through SetTableIndexesMD5Completed.
            Me.InvokeAsync("SetTableIndexesMD5", New Object() {ProjectID, TableName, IndexesMD5}, Me.SetTableIndexesMD5OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SetTableIndexesMD5Completed only when a handler exists.
        ''' </summary>
        Private Sub OnSetTableIndexesMD5OperationCompleted(ByVal arg As Object)
            If (Not (Me.SetTableIndexesMD5CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetTableIndexesMD5Completed(Me, New SetTableIndexesMD5CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends ProjectID and TableName and returns the service's string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/GetToTableDatasMD5", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetToTableDatasMD5(ByVal ProjectID As String, ByVal TableName As String) As String
            ' Blocks until the reply or the timeout.
            Dim results() As Object = Me.Invoke("GetToTableDatasMD5", New Object() {ProjectID, TableName})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetToTableDatasMD5Async(ByVal ProjectID As String, ByVal TableName As String)
            Me.GetToTableDatasMD5Async(ProjectID, TableName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once.
        ''' </summary>
        Public Overloads Sub GetToTableDatasMD5Async(ByVal ProjectID As String, ByVal TableName As String, ByVal userState As Object)
            If (Me.GetToTableDatasMD5OperationCompleted Is Nothing) Then
                Me.GetToTableDatasMD5OperationCompleted = AddressOf Me.OnGetToTableDatasMD5OperationCompleted
            End If
            ' The outcome arrives through GetToTableDatasMD5Completed.
            Me.InvokeAsync("GetToTableDatasMD5", New Object() {ProjectID, TableName}, Me.GetToTableDatasMD5OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetToTableDatasMD5Completed only when a handler exists.
        ''' </summary>
        Private Sub OnGetToTableDatasMD5OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetToTableDatasMD5CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetToTableDatasMD5Completed(Me, New GetToTableDatasMD5CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends ProjectID, TableName and DatasMD5, in that order, and returns the reply string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/SetToTableDatasMD5", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetToTableDatasMD5(ByVal ProjectID As String, ByVal TableName As String, ByVal DatasMD5 As String) As String
            ' DatasMD5 sits at index 2, matching the third parameter.
            Dim results() As Object = Me.Invoke("SetToTableDatasMD5", New Object() {ProjectID, TableName, DatasMD5})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub SetToTableDatasMD5Async(ByVal ProjectID As String, ByVal TableName As String, ByVal DatasMD5 As String)
            Me.SetToTableDatasMD5Async(ProjectID, TableName, DatasMD5, Nothing)
        End Sub
        
        ''' <summary>
        ''' Captures the three strings and returns without waiting.
        ''' </summary>
        Public Overloads Sub SetToTableDatasMD5Async(ByVal ProjectID As String, ByVal TableName As String, ByVal DatasMD5 As String, ByVal userState As Object)
            If (Me.SetToTableDatasMD5OperationCompleted Is Nothing) Then
                Me.SetToTableDatasMD5OperationCompleted = AddressOf Me.OnSetToTableDatasMD5OperationCompleted
            End If
            ' The outcome arrives through SetToTableDatasMD5Completed.
            Me.InvokeAsync("SetToTableDatasMD5", New Object() {ProjectID, TableName, DatasMD5}, Me.SetToTableDatasMD5OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SetToTableDatasMD5Completed only when a handler exists.
        ''' </summary>
        Private Sub OnSetToTableDatasMD5OperationCompleted(ByVal arg As Object)
            If (Not (Me.SetToTableDatasMD5CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetToTableDatasMD5Completed(Me, New SetToTableDatasMD5CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the DataSet as the only element and returns the reply string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/ConvertFielType", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConvertFielType(ByVal dsFrom As System.Data.DataSet) As String
            ' The whole DataSet is serialized into this one blocking request.
            Dim results() As Object = Me.Invoke("ConvertFielType", New Object() {dsFrom})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub ConvertFielTypeAsync(ByVal dsFrom As System.Data.DataSet)
            Me.ConvertFielTypeAsync(dsFrom, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the callback on first use and then reuses it.
        ''' </summary>
        Public Overloads Sub ConvertFielTypeAsync(ByVal dsFrom As System.Data.DataSet, ByVal userState As Object)
            If (Me.ConvertFielTypeOperationCompleted Is Nothing) Then
                Me.ConvertFielTypeOperationCompleted = AddressOf Me.OnConvertFielTypeOperationCompleted
            End If
            ' As with SetTableAndFields, dsFrom is serialized when the request goes out.
            Me.InvokeAsync("ConvertFielType", New Object() {dsFrom}, Me.ConvertFielTypeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ConvertFielTypeCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnConvertFielTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConvertFielTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConvertFielTypeCompleted(Me, New ConvertFielTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments. This class sets no CookieContainer, so unless a caller assigns one,
        ''' no cookie from an earlier Login reply is sent with this request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/Logout", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Logout() As String
            ' New Object(-1) {} is an empty array, which is the form Invoke needs for an operation
            ' with no parameters.
            Dim results() As Object = Me.Invoke("Logout", New Object(-1) {})
            ' The reply is read the same way as for operations that take arguments.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub LogoutAsync()
            Me.LogoutAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request with an empty argument array and returns at once.
        ''' </summary>
        Public Overloads Sub LogoutAsync(ByVal userState As Object)
            If (Me.LogoutOperationCompleted Is Nothing) Then
                Me.LogoutOperationCompleted = AddressOf Me.OnLogoutOperationCompleted
            End If
            ' The outcome arrives through LogoutCompleted.
            Me.InvokeAsync("Logout", New Object(-1) {}, Me.LogoutOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises LogoutCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnLogoutOperationCompleted(ByVal arg As Object)
            If (Not (Me.LogoutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LogoutCompleted(Me, New LogoutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends ReceiverEmails and Info unchanged. This client does no splitting or checking of
        ''' the addresses and returns the service's string reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/SendEMail", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendEMail(ByVal ReceiverEmails As String, ByVal Info As String) As String
            ' Blocks until the service answers, so the caller waits for however long the service
            ' takes to reply.
            Dim results() As Object = Me.Invoke("SendEMail", New Object() {ReceiverEmails, Info})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub SendEMailAsync(ByVal ReceiverEmails As String, ByVal Info As String)
            Me.SendEMailAsync(ReceiverEmails, Info, Nothing)
        End Sub
        
        ''' <summary>
        ''' Captures both strings and returns before the service has replied.
        ''' </summary>
        Public Overloads Sub SendEMailAsync(ByVal ReceiverEmails As String, ByVal Info As String, ByVal userState As Object)
            If (Me.SendEMailOperationCompleted Is Nothing) Then
                Me.SendEMailOperationCompleted = AddressOf Me.OnSendEMailOperationCompleted
            End If
            ' The outcome arrives through SendEMailCompleted, and errors reported by the service
            ' arrive in its Error property.
            Me.InvokeAsync("SendEMail", New Object() {ReceiverEmails, Info}, Me.SendEMailOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SendEMailCompleted only when a handler exists. Otherwise an error from the
        ''' service goes unseen.
        ''' </summary>
        Private Sub OnSendEMailOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendEMailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendEMailCompleted(Me, New SendEMailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends ProjectID alone and returns the reply string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/CheckProjectStatus", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckProjectStatus(ByVal ProjectID As String) As String
            ' Blocks until the reply or the timeout.
            Dim results() As Object = Me.Invoke("CheckProjectStatus", New Object() {ProjectID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub CheckProjectStatusAsync(ByVal ProjectID As String)
            Me.CheckProjectStatusAsync(ProjectID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once.
        ''' </summary>
        Public Overloads Sub CheckProjectStatusAsync(ByVal ProjectID As String, ByVal userState As Object)
            If (Me.CheckProjectStatusOperationCompleted Is Nothing) Then
                Me.CheckProjectStatusOperationCompleted = AddressOf Me.OnCheckProjectStatusOperationCompleted
            End If
            ' The outcome arrives through CheckProjectStatusCompleted.
            Me.InvokeAsync("CheckProjectStatus", New Object() {ProjectID}, Me.CheckProjectStatusOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CheckProjectStatusCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnCheckProjectStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckProjectStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckProjectStatusCompleted(Me, New CheckProjectStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends TableID alone and returns the reply string. The underscore is part of the
        ''' operation name and of its action URI.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/GetSynchroTable_Fields", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSynchroTable_Fields(ByVal TableID As String) As String
            ' The name string must include the underscore exactly, or Invoke finds no matching
            ' method.
            Dim results() As Object = Me.Invoke("GetSynchroTable_Fields", New Object() {TableID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetSynchroTable_FieldsAsync(ByVal TableID As String)
            Me.GetSynchroTable_FieldsAsync(TableID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once.
        ''' </summary>
        Public Overloads Sub GetSynchroTable_FieldsAsync(ByVal TableID As String, ByVal userState As Object)
            If (Me.GetSynchroTable_FieldsOperationCompleted Is Nothing) Then
                Me.GetSynchroTable_FieldsOperationCompleted = AddressOf Me.OnGetSynchroTable_FieldsOperationCompleted
            End If
            ' The outcome arrives through GetSynchroTable_FieldsCompleted.
            Me.InvokeAsync("GetSynchroTable_Fields", New Object() {TableID}, Me.GetSynchroTable_FieldsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetSynchroTable_FieldsCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnGetSynchroTable_FieldsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSynchroTable_FieldsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSynchroTable_FieldsCompleted(Me, New GetSynchroTable_FieldsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends TableID, TableName and a Long. The Long is written as xs:long, so the full 64-bit
        ''' range is carried without truncation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/UpdateTimeStamp", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateTimeStamp(ByVal TableID As String, ByVal TableName As String, ByVal LastTimeStamp As Long) As String
            ' LastTimeStamp is boxed at index 2, after the two strings.
            Dim results() As Object = Me.Invoke("UpdateTimeStamp", New Object() {TableID, TableName, LastTimeStamp})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub UpdateTimeStampAsync(ByVal TableID As String, ByVal TableName As String, ByVal LastTimeStamp As Long)
            Me.UpdateTimeStampAsync(TableID, TableName, LastTimeStamp, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once.
        ''' </summary>
        Public Overloads Sub UpdateTimeStampAsync(ByVal TableID As String, ByVal TableName As String, ByVal LastTimeStamp As Long, ByVal userState As Object)
            If (Me.UpdateTimeStampOperationCompleted Is Nothing) Then
                Me.UpdateTimeStampOperationCompleted = AddressOf Me.OnUpdateTimeStampOperationCompleted
            End If
            ' The Long is boxed into the argument array, and its value is fixed at this point.
            Me.InvokeAsync("UpdateTimeStamp", New Object() {TableID, TableName, LastTimeStamp}, Me.UpdateTimeStampOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises UpdateTimeStampCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnUpdateTimeStampOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateTimeStampCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateTimeStampCompleted(Me, New UpdateTimeStampCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments and returns the reply string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/GetVisitorIP", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVisitorIP() As String
            ' An empty array, as with Logout.
            Dim results() As Object = Me.Invoke("GetVisitorIP", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetVisitorIPAsync()
            Me.GetVisitorIPAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once.
        ''' </summary>
        Public Overloads Sub GetVisitorIPAsync(ByVal userState As Object)
            If (Me.GetVisitorIPOperationCompleted Is Nothing) Then
                Me.GetVisitorIPOperationCompleted = AddressOf Me.OnGetVisitorIPOperationCompleted
            End If
            ' The outcome arrives through GetVisitorIPCompleted.
            Me.InvokeAsync("GetVisitorIP", New Object(-1) {}, Me.GetVisitorIPOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetVisitorIPCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnGetVisitorIPOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVisitorIPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVisitorIPCompleted(Me, New GetVisitorIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments and returns the reply string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/GetDeleteLogParams", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDeleteLogParams() As String
            ' An empty array, as with Logout.
            Dim results() As Object = Me.Invoke("GetDeleteLogParams", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub GetDeleteLogParamsAsync()
            Me.GetDeleteLogParamsAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once.
        ''' </summary>
        Public Overloads Sub GetDeleteLogParamsAsync(ByVal userState As Object)
            If (Me.GetDeleteLogParamsOperationCompleted Is Nothing) Then
                Me.GetDeleteLogParamsOperationCompleted = AddressOf Me.OnGetDeleteLogParamsOperationCompleted
            End If
            ' The outcome arrives through GetDeleteLogParamsCompleted.
            Me.InvokeAsync("GetDeleteLogParams", New Object(-1) {}, Me.GetDeleteLogParamsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetDeleteLogParamsCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnGetDeleteLogParamsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDeleteLogParamsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDeleteLogParamsCompleted(Me, New GetDeleteLogParamsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends UserName, ProjectCode, ProjectName, an Integer Level and Info, and returns the
        ''' reply string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dataservice.example/WriteLog", RequestNamespace:="http://dataservice.example/", ResponseNamespace:="http://dataservice.example/"& _ 
            "", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WriteLog(ByVal UserName As String, ByVal ProjectCode As String, ByVal ProjectName As String, ByVal Level As Integer, ByVal Info As String) As String
            ' Level is boxed at index 3, between ProjectName and Info. Keep it there if the order
            ' is ever touched.
            Dim results() As Object = Me.Invoke("WriteLog", New Object() {UserName, ProjectCode, ProjectName, Level, Info})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState.
        ''' </summary>
        Public Overloads Sub WriteLogAsync(ByVal UserName As String, ByVal ProjectCode As String, ByVal ProjectName As String, ByVal Level As Integer, ByVal Info As String)
            Me.WriteLogAsync(UserName, ProjectCode, ProjectName, Level, Info, Nothing)
        End Sub
        
        ''' <summary>
        ''' Captures all five values before returning.
        ''' </summary>
        Public Overloads Sub WriteLogAsync(ByVal UserName As String, ByVal ProjectCode As String, ByVal ProjectName As String, ByVal Level As Integer, ByVal Info As String, ByVal userState As Object)
            If (Me.WriteLogOperationCompleted Is Nothing) Then
                Me.WriteLogOperationCompleted = AddressOf Me.OnWriteLogOperationCompleted
            End If
            ' A log write started here can fail without anyone noticing unless a WriteLogCompleted
            ' handler checks Error.
            Me.InvokeAsync("WriteLog", New Object() {UserName, ProjectCode, ProjectName, Level, Info}, Me.WriteLogOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises WriteLogCompleted only when a handler exists.
        ''' </summary>
        Private Sub OnWriteLogOperationCompleted(ByVal arg As Object)
            If (Not (Me.WriteLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WriteLogCompleted(Me, New WriteLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This cancels the pending async call that was started with this same userState object.
        ''' That call's Completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Delegates to the base class. A Nothing userState matches the calls started without
            ' state, so such calls cannot be picked out one by one.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only when the host is the text localhost in any letter case and the port is
        ''' 1024 or higher. The constructor and the Url setter use it to decide about default
        ''' credentials.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL is reported as not local rather than parsed.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing and the empty-string reference both end here without building a Uri.
                Return false
            End If
            ' A relative or malformed URL makes this constructor throw UriFormatException. The
            ' exception escapes from the client constructor or from the Url setter that called
            ' this check.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Both the port test and the host test passed.
                Return true
            End If
            ' Any other absolute URL, remote or local, counts as not local.
            Return false
        End Function
    End Class
    
End Namespace
