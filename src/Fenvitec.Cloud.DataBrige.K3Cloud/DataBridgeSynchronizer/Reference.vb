Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DataBridgeSynchronizer
    
    ''' <summary>
    ''' Proxy for the DataBridgeSynchronizer SOAP service. Every operation returns the service's
    ''' reply as a String and comes in three forms: a blocking call, an async call without
    ''' userState, and an async call with userState. Async results arrive only through the matching
    ''' Completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DataBridgeSynchronizerSoap", [Namespace]:="http://datasync.example/")>  _
    Public Class DataBridgeSynchronizer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each completion callback is created on the first async call of its operation and reused
        ''' afterwards, so repeated calls allocate no new delegate.
        ''' </summary>
        Private CheckTableExistsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays Nothing until the first CreateTableAsync call with userState assigns it. The
        ''' overload without userState passes through that call, so both async forms share this one
        ''' delegate.
        ''' </summary>
        Private CreateTableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled lazily by CheckIndexesAsync and bound to OnCheckIndexesOperationCompleted. From
        ''' then on every async CheckIndexes call hands InvokeAsync this same instance.
        ''' </summary>
        Private CheckIndexesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for SendByteDataAsync. It is Nothing before the first async byte
        ''' upload and points at OnSendByteDataOperationCompleted afterwards.
        ''' </summary>
        Private SendByteDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Bound on first use to OnSynchroDataByByteOperationCompleted, which forwards the reply to
        ''' the SynchroDataByByteCompleted event.
        ''' </summary>
        Private SynchroDataByByteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily assigned callback for DeleteDataByByteAsync. It is kept separate from the
        ''' SynchroDataByByte field even though both operations take identical arguments, so each
        ''' reply reaches its own event.
        ''' </summary>
        Private DeleteDataByByteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for TruncateTableAsync, created on the first async call and reused afterwards.
        ''' </summary>
        Private TruncateTableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for CheckTableDataRowsAsync. Like the others, it is assigned only inside the
        ''' async overload that takes userState.
        ''' </summary>
        Private CheckTableDataRowsOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Bound on first use to OnCheckDataByByteOperationCompleted, so CheckDataByByte replies
        ''' are kept apart from the Synchro and Delete replies that share its argument list.
        ''' </summary>
        Private CheckDataByByteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for WriteLogAsync. It is created once per proxy instance, not once per log
        ''' entry.
        ''' </summary>
        Private WriteLogOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for DeleteLogAsync, assigned the first time that operation runs asynchronously.
        ''' </summary>
        Private DeleteLogOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically for a local address.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings and is assigned through the shadowed Url
        ''' setter. At that point the flag is still False and the base URL is unset, so the setter's
        ''' check does not fire.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs before any shadowed member is touched, so the first Url
            ' assignment below finds no earlier address and only the new value is inspected.
            MyBase.New
            ' This assignment goes through the shadowed Me.Url setter, not straight to MyBase.Url.
            ' A configured address of host localhost on port 8080 makes the check below True; a
            ' remote host or localhost on port 80 makes it False.
            Me.Url = My.MySettings.Default.Fenvitec_Cloud_DataBrige_K3Cloud_DataBridgeSynchronizer_DataBridgeSynchronizer
            ' A local address enables default credentials but leaves the flag False, so a later
            ' switch to a remote URL clears them again. For any other address the flag is set
            ' True, and later URL changes never touch credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed UseDefaultCredentials property, whose
                ' setter also sets the explicit flag to True. That is why the next line has to run
                ' after it to put the flag back.
                Me.UseDefaultCredentials = true
                ' Without this reset the flag would stay True from the line above, and the Url
                ' setter would never withdraw default credentials when the proxy is later pointed
                ' at a non-local host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote host, or localhost on a port below 1024, lands here. Credentials keep
                ' the base class default, and the flag makes the Url setter leave them alone from
                ' now on.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows, not Overrides: the credential bookkeeping runs only when the proxy is used
        ''' through this type. Setting Url through a SoapHttpClientProtocol reference skips it.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' This reads straight from the base class. The value therefore includes any
                ' address written through a SoapHttpClientProtocol reference, where the credential
                ' check was bypassed.
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are cleared only when moving from a localhost address on
                ' port 1024 or above to any other address, and only if the caller never set
                ' UseDefaultCredentials. Once a caller sets it, any later URL change leaves
                ' credentials alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' The write goes to MyBase, not Me, so clearing credentials does not set the
                    ' explicit flag. Example: from localhost on port 8080 with the flag False, a
                    ' new remote address turns credentials off. Moving back to a localhost address
                    ' later does not turn them on again, because only the constructor ever sets
                    ' them True automatically.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The old URL must be assigned after the check above, because the check reads
                ' MyBase.Url to learn where the proxy pointed before. Swapping the order would
                ' compare the new URL with itself.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same rule as Url: assignments made through a base-class reference do not set the
        ''' explicit flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' This reports the base value. The Url setter may have cleared that value to False
                ' without the explicit flag changing.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Only assignments that pass through this shadowed setter reach the flag below. A
                ' True set here survives any later Url change, including a move from localhost to
                ' a remote host.
                MyBase.UseDefaultCredentials = value
                ' Any explicit assignment, including False, pins the setting, so the Url setter
                ' stops adjusting it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Visual Basic backs this event with a hidden field named CheckTableExistsCompletedEvent,
        ''' which OnCheckTableExistsOperationCompleted tests for Nothing before raising it.
        ''' </summary>
        Public Event CheckTableExistsCompleted As CheckTableExistsCompletedEventHandler
        
        ''' <summary>
        ''' Raised only by OnCreateTableOperationCompleted. It is the sole channel through which a
        ''' CreateTableAsync reply or error reaches the caller.
        ''' </summary>
        Public Event CreateTableCompleted As CreateTableCompletedEventHandler
        
        ''' <summary>
        ''' Receives CheckIndexesAsync outcomes. Subscribers get sender Me, so one handler can tell
        ''' apart several proxy instances.
        ''' </summary>
        Public Event CheckIndexesCompleted As CheckIndexesCompletedEventHandler
        
        ''' <summary>
        ''' Delivers SendByteDataAsync replies. The Synchro, Delete and CheckDataByByte events are
        ''' separate, so a handler here sees only upload results.
        ''' </summary>
        Public Event SendByteDataCompleted As SendByteDataCompletedEventHandler
        
        ''' <summary>
        ''' Raised after SynchroDataByByteAsync finishes, whether the call succeeded, failed or was
        ''' cancelled.
        ''' </summary>
        Public Event SynchroDataByByteCompleted As SynchroDataByByteCompletedEventHandler
        
        ''' <summary>
        ''' The DeleteDataByByteAsync outcome arrives here even when the request failed. Error on
        ''' the event args then carries the exception.
        ''' </summary>
        Public Event DeleteDataByByteCompleted As DeleteDataByByteCompletedEventHandler
        
        ''' <summary>
        ''' Raised for TruncateTableAsync. If no handler is attached at completion time, the result
        ''' and any error are dropped.
        ''' </summary>
        Public Event TruncateTableCompleted As TruncateTableCompletedEventHandler
        
        ''' <summary>
        ''' Delivers CheckTableDataRowsAsync replies as the event args type of the same name.
        ''' </summary>
        Public Event CheckTableDataRowsCompleted As CheckTableDataRowsCompletedEventHandler
        
        ''' <summary>
        ''' Raised by OnCheckDataByByteOperationCompleted once a CheckDataByByteAsync call returns.
        ''' </summary>
        Public Event CheckDataByByteCompleted As CheckDataByByteCompletedEventHandler
        
        ''' <summary>
        ''' Completion event for WriteLogAsync. A fire-and-forget caller that never subscribes also
        ''' never sees failures.
        ''' </summary>
        Public Event WriteLogCompleted As WriteLogCompletedEventHandler
        
        ''' <summary>
        ''' Completion event for DeleteLogAsync, raised with the userState given to the call.
        ''' </summary>
        Public Event DeleteLogCompleted As DeleteLogCompletedEventHandler
        
        ''' <summary>
        ''' The action URI and namespaces must match the service contract exactly. A mismatch makes
        ''' the server reject or misroute the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/CheckTableExists", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckTableExists(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String) As String
            ' The method name must match this method, and the array order must match the parameter
            ' order, because Invoke maps the values by position onto the request. The single reply
            ' value is results(0). A SOAP fault surfaces as an exception rather than a return
            ' value.
            Dim results() As Object = Me.Invoke("CheckTableExists", New Object() {ProjectID, ConnectionStringTo, TableName})
            ' A reply element of Nothing returns Nothing. A non-String element would throw
            ' InvalidCastException here rather than come back as a value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState means the completed event args carry UserState Nothing.
        ''' Handlers then cannot tell apart several overlapping CheckTableExists calls.
        ''' </summary>
        Public Overloads Sub CheckTableExistsAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String)
            ' This forwards to the overload below, so the callback setup there also covers this
            ' form.
            Me.CheckTableExistsAsync(ProjectID, ConnectionStringTo, TableName, Nothing)
        End Sub
        
        Public Overloads Sub CheckTableExistsAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal userState As Object)
            ' The test and the assignment are not locked. Two threads racing here would each build
            ' an equivalent delegate bound to the same method, so either one serves.
            If (Me.CheckTableExistsOperationCompleted Is Nothing) Then
                ' AddressOf binds to this instance. The completion therefore raises events on the
                ' same proxy the caller subscribed to.
                Me.CheckTableExistsOperationCompleted = AddressOf Me.OnCheckTableExistsOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback runs later on the synchronization context
            ' captured at the call, so WinForms handlers get the result on the UI thread.
            Me.InvokeAsync("CheckTableExists", New Object() {ProjectID, ConnectionStringTo, TableName}, Me.CheckTableExistsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class passes the InvokeCompletedEventArgs it built for this call as arg. The
        ''' method is private and reached only through the delegate field.
        ''' </summary>
        Private Sub OnCheckTableExistsOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the outcome is discarded, including any error, so callers
            ' of the async form must subscribe before the reply can arrive.
            If (Not (Me.CheckTableExistsCompletedEvent) Is Nothing) Then
                ' The cast is direct. Every path that reaches this method is an InvokeAsync call
                ' that supplies this args type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged. The event
                ' args expose the reply string from Results.
                RaiseEvent CheckTableExistsCompleted(Me, New CheckTableExistsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CreateTable sends a DataSet plus Boolean and Integer values alongside the strings. All
        ''' eight are serialized from the object array below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/CreateTable", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateTable(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet, ByVal IsSynchroIndexes As Boolean, ByVal TableSynchroType As Integer, ByVal RowTagFieldName As String, ByVal TimeStampFileName As String) As String
            ' The array lists all eight arguments in declaration order. Adding, removing or
            ' reordering a parameter means changing this array, the async array and both async
            ' signatures together.
            Dim results() As Object = Me.Invoke("CreateTable", New Object() {ProjectID, ConnectionStringTo, TableName, dsFrom, IsSynchroIndexes, TableSynchroType, RowTagFieldName, TimeStampFileName})
            ' The reply is taken from position 0, the single return value of the operation.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This forwards with Nothing userState. The nine-argument overload does the callback
        ''' setup.
        ''' </summary>
        Public Overloads Sub CreateTableAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet, ByVal IsSynchroIndexes As Boolean, ByVal TableSynchroType As Integer, ByVal RowTagFieldName As String, ByVal TimeStampFileName As String)
            Me.CreateTableAsync(ProjectID, ConnectionStringTo, TableName, dsFrom, IsSynchroIndexes, TableSynchroType, RowTagFieldName, TimeStampFileName, Nothing)
        End Sub
        
        ''' <summary>
        ''' The eight operation arguments are followed by userState, which the service never sees.
        ''' It returns unchanged in the completed event args.
        ''' </summary>
        Public Overloads Sub CreateTableAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet, ByVal IsSynchroIndexes As Boolean, ByVal TableSynchroType As Integer, ByVal RowTagFieldName As String, ByVal TimeStampFileName As String, ByVal userState As Object)
            ' On the first call the field is empty, so it is filled once. Later calls skip the
            ' assignment.
            If (Me.CreateTableOperationCompleted Is Nothing) Then
                Me.CreateTableOperationCompleted = AddressOf Me.OnCreateTableOperationCompleted
            End If
            ' This returns before the service answers. The DataSet is serialized as part of this
            ' call, so it should not be changed until the request has been sent.
            Me.InvokeAsync("CreateTable", New Object() {ProjectID, ConnectionStringTo, TableName, dsFrom, IsSynchroIndexes, TableSynchroType, RowTagFieldName, TimeStampFileName}, Me.CreateTableOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs once for each CreateTableAsync call when that call completes.
        ''' </summary>
        Private Sub OnCreateTableOperationCompleted(ByVal arg As Object)
            ' The check happens at completion time, not at call time. A handler attached after the
            ' call but before the reply still receives it.
            If (Not (Me.CreateTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled and Error travel to the event args unchanged, so handlers check Error
                ' before reading the result.
                RaiseEvent CreateTableCompleted(Me, New CreateTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CheckIndexes takes the first four CreateTable arguments, the DataSet included, and
        ''' nothing more.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/CheckIndexes", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckIndexes(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet) As String
            ' Four values in parameter order, matching the CheckIndexes signature one to one.
            Dim results() As Object = Me.Invoke("CheckIndexes", New Object() {ProjectID, ConnectionStringTo, TableName, dsFrom})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This forwards with Nothing userState to the five-argument overload.
        ''' </summary>
        Public Overloads Sub CheckIndexesAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet)
            Me.CheckIndexesAsync(ProjectID, ConnectionStringTo, TableName, dsFrom, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes last and is not sent to the service. It only identifies this call in the
        ''' event args and for CancelAsync.
        ''' </summary>
        Public Overloads Sub CheckIndexesAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal dsFrom As System.Data.DataSet, ByVal userState As Object)
            If (Me.CheckIndexesOperationCompleted Is Nothing) Then
                Me.CheckIndexesOperationCompleted = AddressOf Me.OnCheckIndexesOperationCompleted
            End If
            ' The same four-element array as the blocking form, plus the shared callback and
            ' userState.
            Me.InvokeAsync("CheckIndexes", New Object() {ProjectID, ConnectionStringTo, TableName, dsFrom}, Me.CheckIndexesOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckIndexesOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completion is ignored and nothing is raised.
            If (Not (Me.CheckIndexesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The reply is wrapped with the error, cancel flag and userState of the same call.
                RaiseEvent CheckIndexesCompleted(Me, New CheckIndexesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only SessionID and the bytes go out here. The Synchro, Delete and CheckDataByByte
        ''' operations take a SessionID as well, and pass no byte data themselves.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/SendByteData", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendByteData(ByVal SessionID As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Data() As Byte) As String
            ' The XmlElement attribute on Data sends the bytes as base64 text, so the payload
            ' grows by about a third. For example, 300 bytes become 400 characters, because every
            ' 3 bytes turn into 4 characters.
            Dim results() As Object = Me.Invoke("SendByteData", New Object() {SessionID, Data})
            ' The reply string is returned as sent by the service. This method does not parse or
            ' check it.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing userState. Overlapping uploads started this way cannot be told
        ''' apart in the completed event.
        ''' </summary>
        Public Overloads Sub SendByteDataAsync(ByVal SessionID As String, ByVal Data() As Byte)
            Me.SendByteDataAsync(SessionID, Data, Nothing)
        End Sub
        
        ''' <summary>
        ''' Data is placed in the argument array by reference. Changing the array before the request
        ''' is written would change what is sent.
        ''' </summary>
        Public Overloads Sub SendByteDataAsync(ByVal SessionID As String, ByVal Data() As Byte, ByVal userState As Object)
            If (Me.SendByteDataOperationCompleted Is Nothing) Then
                Me.SendByteDataOperationCompleted = AddressOf Me.OnSendByteDataOperationCompleted
            End If
            ' The same two-element array as the blocking SendByteData: SessionID first, then Data.
            Me.InvokeAsync("SendByteData", New Object() {SessionID, Data}, Me.SendByteDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SendByteDataCompleted only if a handler is attached at the moment the upload
        ''' finishes.
        ''' </summary>
        Private Sub OnSendByteDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendByteDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendByteDataCompleted(Me, New SendByteDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' RowTagField and SessionID are sent as given. Their meaning is defined by the service,
        ''' not by this proxy.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/SynchroDataByByte", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SynchroDataByByte(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String) As String
            ' SynchroDataByByte, DeleteDataByByte and CheckDataByByte build identical five-element
            ' arrays. Only the method name string and the action URI choose which operation runs,
            ' so a wrong name silently sends the same data elsewhere.
            Dim results() As Object = Me.Invoke("SynchroDataByByte", New Object() {ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing userState to the six-argument overload.
        ''' </summary>
        Public Overloads Sub SynchroDataByByteAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String)
            Me.SynchroDataByByteAsync(ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The five operation arguments come first, with userState last; only the five are sent.
        ''' </summary>
        Public Overloads Sub SynchroDataByByteAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String, ByVal userState As Object)
            If (Me.SynchroDataByByteOperationCompleted Is Nothing) Then
                Me.SynchroDataByByteOperationCompleted = AddressOf Me.OnSynchroDataByByteOperationCompleted
            End If
            ' Uses the method name SynchroDataByByte, which must stay in step with the SOAP action
            ' on the blocking method.
            Me.InvokeAsync("SynchroDataByByte", New Object() {ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID}, Me.SynchroDataByByteOperationCompleted, userState)
        End Sub
        
        Private Sub OnSynchroDataByByteOperationCompleted(ByVal arg As Object)
            ' The event field is checked each time a reply arrives, not once per proxy.
            If (Not (Me.SynchroDataByByteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SynchroDataByByteCompleted(Me, New SynchroDataByByteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/DeleteDataByByte", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteDataByByte(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String) As String
            ' The argument list is the same as SynchroDataByByte. The DeleteDataByByte name string
            ' is all that routes this request differently.
            Dim results() As Object = Me.Invoke("DeleteDataByByte", New Object() {ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing userState.
        ''' </summary>
        Public Overloads Sub DeleteDataByByteAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String)
            Me.DeleteDataByByteAsync(ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID, Nothing)
        End Sub
        
        Public Overloads Sub DeleteDataByByteAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String, ByVal userState As Object)
            If (Me.DeleteDataByByteOperationCompleted Is Nothing) Then
                Me.DeleteDataByByteOperationCompleted = AddressOf Me.OnDeleteDataByByteOperationCompleted
            End If
            ' The name string here selects the delete operation. Copying the Synchro line without
            ' changing the name would run the wrong operation.
            Me.InvokeAsync("DeleteDataByByte", New Object() {ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID}, Me.DeleteDataByByteOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteDataByByteOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the outcome of a delete is dropped, errors included.
            If (Not (Me.DeleteDataByByteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteDataByByteCompleted(Me, New DeleteDataByByteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/TruncateTable", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TruncateTable(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String) As String
            ' TruncateTable takes exactly the CheckTableExists arguments, so only the operation
            ' name tells the two requests apart.
            Dim results() As Object = Me.Invoke("TruncateTable", New Object() {ProjectID, ConnectionStringTo, TableName})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing userState.
        ''' </summary>
        Public Overloads Sub TruncateTableAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String)
            Me.TruncateTableAsync(ProjectID, ConnectionStringTo, TableName, Nothing)
        End Sub
        
        Public Overloads Sub TruncateTableAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal userState As Object)
            If (Me.TruncateTableOperationCompleted Is Nothing) Then
                Me.TruncateTableOperationCompleted = AddressOf Me.OnTruncateTableOperationCompleted
            End If
            ' Three arguments, then the shared callback and userState.
            Me.InvokeAsync("TruncateTable", New Object() {ProjectID, ConnectionStringTo, TableName}, Me.TruncateTableOperationCompleted, userState)
        End Sub
        
        Private Sub OnTruncateTableOperationCompleted(ByVal arg As Object)
            ' The handler check happens when the reply arrives.
            If (Not (Me.TruncateTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TruncateTableCompleted(Me, New TruncateTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/CheckTableDataRows", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckTableDataRows(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal SourceDataRows As Long) As String
            ' SourceDataRows is a Long and is boxed into the array. Counts above Integer's limit
            ' of 2147483647 still fit.
            Dim results() As Object = Me.Invoke("CheckTableDataRows", New Object() {ProjectID, ConnectionStringTo, TableName, SourceDataRows})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing userState.
        ''' </summary>
        Public Overloads Sub CheckTableDataRowsAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal SourceDataRows As Long)
            Me.CheckTableDataRowsAsync(ProjectID, ConnectionStringTo, TableName, SourceDataRows, Nothing)
        End Sub
        
        Public Overloads Sub CheckTableDataRowsAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal SourceDataRows As Long, ByVal userState As Object)
            If (Me.CheckTableDataRowsOperationCompleted Is Nothing) Then
                Me.CheckTableDataRowsOperationCompleted = AddressOf Me.OnCheckTableDataRowsOperationCompleted
            End If
            ' The Long is boxed here too, in fourth position, matching the blocking call.
            Me.InvokeAsync("CheckTableDataRows", New Object() {ProjectID, ConnectionStringTo, TableName, SourceDataRows}, Me.CheckTableDataRowsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckTableDataRowsOperationCompleted(ByVal arg As Object)
            ' Raises CheckTableDataRowsCompleted only if someone is listening.
            If (Not (Me.CheckTableDataRowsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckTableDataRowsCompleted(Me, New CheckTableDataRowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/CheckDataByByte", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckDataByByte(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String) As String
            ' This is the third operation with the SynchroDataByByte argument list. It differs
            ' from the other two only by its name and action URI.
            Dim results() As Object = Me.Invoke("CheckDataByByte", New Object() {ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing userState.
        ''' </summary>
        Public Overloads Sub CheckDataByByteAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String)
            Me.CheckDataByByteAsync(ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID, Nothing)
        End Sub
        
        Public Overloads Sub CheckDataByByteAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal TableName As String, ByVal RowTagField As String, ByVal SessionID As String, ByVal userState As Object)
            If (Me.CheckDataByByteOperationCompleted Is Nothing) Then
                Me.CheckDataByByteOperationCompleted = AddressOf Me.OnCheckDataByByteOperationCompleted
            End If
            ' The name string CheckDataByByte must match the blocking method's SOAP action.
            Me.InvokeAsync("CheckDataByByte", New Object() {ProjectID, ConnectionStringTo, TableName, RowTagField, SessionID}, Me.CheckDataByByteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckDataByByteOperationCompleted(ByVal arg As Object)
            ' The completion is ignored when no handler is attached.
            If (Not (Me.CheckDataByByteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckDataByByteCompleted(Me, New CheckDataByByteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/WriteLog", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WriteLog(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal UserName As String, ByVal ProjectCode As String, ByVal ProjectName As String, ByVal IsError As Integer, ByVal Info As String) As String
            ' IsError is an Integer, not a Boolean. The proxy passes any value through without
            ' checking it.
            Dim results() As Object = Me.Invoke("WriteLog", New Object() {ProjectID, ConnectionStringTo, UserName, ProjectCode, ProjectName, IsError, Info})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing userState. Log writes started this way cannot be cancelled one by
        ''' one.
        ''' </summary>
        Public Overloads Sub WriteLogAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal UserName As String, ByVal ProjectCode As String, ByVal ProjectName As String, ByVal IsError As Integer, ByVal Info As String)
            Me.WriteLogAsync(ProjectID, ConnectionStringTo, UserName, ProjectCode, ProjectName, IsError, Info, Nothing)
        End Sub
        
        Public Overloads Sub WriteLogAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal UserName As String, ByVal ProjectCode As String, ByVal ProjectName As String, ByVal IsError As Integer, ByVal Info As String, ByVal userState As Object)
            If (Me.WriteLogOperationCompleted Is Nothing) Then
                Me.WriteLogOperationCompleted = AddressOf Me.OnWriteLogOperationCompleted
            End If
            ' Seven arguments in the same order as the blocking WriteLog.
            Me.InvokeAsync("WriteLog", New Object() {ProjectID, ConnectionStringTo, UserName, ProjectCode, ProjectName, IsError, Info}, Me.WriteLogOperationCompleted, userState)
        End Sub
        
        Private Sub OnWriteLogOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, a failed log write surfaces nowhere.
            If (Not (Me.WriteLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WriteLogCompleted(Me, New WriteLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://datasync.example/DeleteLog", RequestNamespace:="http://datasync.example/", ResponseNamespace:="http://datasync.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteLog(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal LogDays As Integer, ByVal ErrLogDays As Integer) As String
            ' LogDays and ErrLogDays are passed as given. No range check happens here, so zero or
            ' negative values reach the service unchanged.
            Dim results() As Object = Me.Invoke("DeleteLog", New Object() {ProjectID, ConnectionStringTo, LogDays, ErrLogDays})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing userState.
        ''' </summary>
        Public Overloads Sub DeleteLogAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal LogDays As Integer, ByVal ErrLogDays As Integer)
            Me.DeleteLogAsync(ProjectID, ConnectionStringTo, LogDays, ErrLogDays, Nothing)
        End Sub
        
        Public Overloads Sub DeleteLogAsync(ByVal ProjectID As String, ByVal ConnectionStringTo As String, ByVal LogDays As Integer, ByVal ErrLogDays As Integer, ByVal userState As Object)
            If (Me.DeleteLogOperationCompleted Is Nothing) Then
                Me.DeleteLogOperationCompleted = AddressOf Me.OnDeleteLogOperationCompleted
            End If
            ' The two day counts are boxed Integers in third and fourth position.
            Me.InvokeAsync("DeleteLog", New Object() {ProjectID, ConnectionStringTo, LogDays, ErrLogDays}, Me.DeleteLogOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteLogOperationCompleted(ByVal arg As Object)
            ' The handler check happens at completion time.
            If (Not (Me.DeleteLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteLogCompleted(Me, New DeleteLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This cancels only the pending call started with the same userState object. Calls made
        ''' through the overloads without userState pass Nothing, so supply a distinct userState for
        ''' any call you may need to cancel.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This forwards unchanged to the base class. Unlike Url and UseDefaultCredentials, the
            ' shadowing adds no behavior of its own.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only when the address names host localhost with a port of 1024 or above.
        ''' The scheme and path play no part.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' This early exit keeps Nothing and empty strings away from the Uri constructor, which
            ' would otherwise throw for them.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' An absent address is treated as non-local. This is what lets the Url setter pass
                ' its first check when no earlier address was stored.
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw. The Url setter then
            ' fails before it stores anything, and the constructor fails the same way if the
            ' configured address is bad.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Both conditions held: the address is a localhost address on port 1024 or above.
                Return true
            End If
            ' Any other host, or localhost below port 1024, counts as non-local.
            Return false
        End Function
    End Class
    
End Namespace
