Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TowMagicService
    
    ''' <summary>
    ''' SOAP client for the dispatch web service. Each operation has a blocking call plus an async
    ''' pair that reports back through a Completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="TowMagicServiceSoap", [Namespace]:="http://tows.example/")>  _
    Public Class TowMagicService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each callback field is filled on the first async call of its operation and reused by
        ''' later calls.
        ''' </summary>
        Private GetUserProductKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Each operation keeps its own delegate field, so a completion is sent only to the handler
        ''' and event of the operation that started it.
        ''' </summary>
        Private AddTowmagicProContractorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetTowMagicProcontractorIdOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MapContractorToBilliingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCallInformationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetJobImporterFaxCountOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is True once a caller has chosen credentials. The Url setter only withdraws default
        ''' credentials while it is False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Assigning through Me.Url runs the shadowed setter, so its credential check also runs for
        ''' this first assignment.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings when the object is built. Setting Url
            ' afterwards overrides it.
            Me.Url = My.MySettings.Default.RenbeVio_Accounting_TowMagicService_TowMagicService
            ' A localhost endpoint gets default credentials automatically but is flagged as not
            ' explicit, so moving Url to another host can turn them off again.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The assignment above goes through the shadowed setter, which marks credentials
                ' as explicit. This line must come after it to clear that mark again, or a later
                ' move to a remote Url would keep the automatically enabled credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote endpoint counts as explicit, so later Url changes never alter
                ' credentials on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows only hides the base property. Code that sets Url through a
        ''' SoapHttpClientProtocol reference skips the credential rule below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are dropped only when all three hold: the old URL is local,
                ' credentials were switched on automatically, and the new URL is not local. This
                ' keeps automatically enabled credentials from carrying over to a remote host.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used instead of Me so the explicit flag stays False. Example:
                    ' built with host localhost on port 8080, credentials are on. Setting Url to a
                    ' remote host turns them off. Setting Url back to localhost leaves them off,
                    ' because no code path here turns them on again.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new value is stored only after the check, because the check must read the
                ' old URL from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, counts as explicit. After it, Url changes
        ''' leave credentials alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Only the constructor ever sets this flag back to False, so once a caller assigns
                ' this property the Url setter stops changing credentials for the rest of the
                ' object's life.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' These events fire only for the async calls. Handlers get back the userState that was
        ''' passed in.
        ''' </summary>
        Public Event GetUserProductKeyCompleted As GetUserProductKeyCompletedEventHandler
        
        ''' <summary>
        ''' The three events that use plain AsyncCompletedEventArgs belong to operations with no
        ''' return value, so their handlers get no Result and can only inspect Error and Cancelled.
        ''' </summary>
        Public Event AddTowmagicProContractorCompleted As AddTowmagicProContractorCompletedEventHandler
        
        Public Event SetTowMagicProcontractorIdCompleted As SetTowMagicProcontractorIdCompletedEventHandler
        
        Public Event MapContractorToBilliingCompleted As MapContractorToBilliingCompletedEventHandler
        
        Public Event GetCallInformationCompleted As GetCallInformationCompletedEventHandler
        
        Public Event GetJobImporterFaxCountCompleted As GetJobImporterFaxCountCompletedEventHandler
        
        ''' <summary>
        ''' In wrapped literal style, the request is one element named after the operation, and each
        ''' parameter becomes a child element named after that parameter. Renaming userId changes
        ''' the XML that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tows.example/GetUserProductKey", RequestNamespace:="http://tows.example/", ResponseNamespace:="http://tows.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserProductKey(ByVal userId As Integer) As Integer
            ' Invoke finds this method's SOAP attribute by the name string, so the string must
            ' match the method name. The array must list the arguments in declared order. The call
            ' blocks until the response arrives, and a SOAP fault is raised as SoapException.
            Dim results() As Object = Me.Invoke("GetUserProductKey", New Object() {userId})
            ' Element 0 of the response holds the return value, and CType unboxes it to Integer.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState means the call is not registered for cancellation, so
        ''' CancelAsync cannot single it out.
        ''' </summary>
        Public Overloads Sub GetUserProductKeyAsync(ByVal userId As Integer)
            Me.GetUserProductKeyAsync(userId, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-null userState identifies the call for CancelAsync. The base class rejects a
        ''' userState that is still in use by a pending call.
        ''' </summary>
        Public Overloads Sub GetUserProductKeyAsync(ByVal userId As Integer, ByVal userState As Object)
            ' The delegate is created lazily and then reused. If two threads race here, each
            ' assigns an equivalent delegate to the same handler.
            If (Me.GetUserProductKeyOperationCompleted Is Nothing) Then
                Me.GetUserProductKeyOperationCompleted = AddressOf Me.OnGetUserProductKeyOperationCompleted
            End If
            ' InvokeAsync returns at once. The base class captures the current synchronization
            ' context, so in a UI app the callback, and therefore the Completed event, runs on the
            ' thread that started the call.
            Me.InvokeAsync("GetUserProductKey", New Object() {userId}, Me.GetUserProductKeyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' VB exposes the hidden backing field of the GetUserProductKeyCompleted event as
        ''' GetUserProductKeyCompletedEvent, and the check below reads that field to see whether any
        ''' handler is attached.
        ''' </summary>
        Private Sub OnGetUserProductKeyOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the result and any error of the call are discarded without
            ' notice.
            If (Not (Me.GetUserProductKeyCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs to this callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failure is not thrown here. It surfaces when the handler reads Result.
                RaiseEvent GetUserProductKeyCompleted(Me, New GetUserProductKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The motorclub argument is written as the text name of the enum member, not its number.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tows.example/AddTowmagicProContractor", RequestNamespace:="http://tows.example/", ResponseNamespace:="http://tows.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddTowmagicProContractor(ByVal userId As Integer, ByVal contractorId As String, ByVal motorclub As MotorClubSource)
            ' The response carries no values, so the returned array is ignored. A SOAP fault or
            ' transport error is still thrown from Invoke.
            Me.Invoke("AddTowmagicProContractor", New Object() {userId, contractorId, motorclub})
        End Sub
        
        Public Overloads Sub AddTowmagicProContractorAsync(ByVal userId As Integer, ByVal contractorId As String, ByVal motorclub As MotorClubSource)
            Me.AddTowmagicProContractorAsync(userId, contractorId, motorclub, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same userState rules apply as for the other async calls: a value that a pending call
        ''' still holds is rejected, and only a non-null value can be cancelled.
        ''' </summary>
        Public Overloads Sub AddTowmagicProContractorAsync(ByVal userId As Integer, ByVal contractorId As String, ByVal motorclub As MotorClubSource, ByVal userState As Object)
            If (Me.AddTowmagicProContractorOperationCompleted Is Nothing) Then
                Me.AddTowmagicProContractorOperationCompleted = AddressOf Me.OnAddTowmagicProContractorOperationCompleted
            End If
            Me.InvokeAsync("AddTowmagicProContractor", New Object() {userId, contractorId, motorclub}, Me.AddTowmagicProContractorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' No Result property exists for this operation, so a failure is never rethrown. A handler
        ''' that ignores e.Error will miss a failed call.
        ''' </summary>
        Private Sub OnAddTowmagicProContractorOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddTowmagicProContractorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddTowmagicProContractorCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' There are four wrapped parameters, so the request carries four child elements whose
        ''' names and order follow the declaration below.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tows.example/SetTowMagicProcontractorId", RequestNamespace:="http://tows.example/", ResponseNamespace:="http://tows.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetTowMagicProcontractorId(ByVal userId As Integer, ByVal contractorId As String, ByVal motorClub As MotorClubSource, ByVal vendorPhone As String)
            ' The vendorPhone string is passed as given. This method does not check its format.
            Me.Invoke("SetTowMagicProcontractorId", New Object() {userId, contractorId, motorClub, vendorPhone})
        End Sub
        
        Public Overloads Sub SetTowMagicProcontractorIdAsync(ByVal userId As Integer, ByVal contractorId As String, ByVal motorClub As MotorClubSource, ByVal vendorPhone As String)
            Me.SetTowMagicProcontractorIdAsync(userId, contractorId, motorClub, vendorPhone, Nothing)
        End Sub
        
        ''' <summary>
        ''' This follows the same lazy-delegate and userState pattern as the other async operations.
        ''' </summary>
        Public Overloads Sub SetTowMagicProcontractorIdAsync(ByVal userId As Integer, ByVal contractorId As String, ByVal motorClub As MotorClubSource, ByVal vendorPhone As String, ByVal userState As Object)
            If (Me.SetTowMagicProcontractorIdOperationCompleted Is Nothing) Then
                Me.SetTowMagicProcontractorIdOperationCompleted = AddressOf Me.OnSetTowMagicProcontractorIdOperationCompleted
            End If
            Me.InvokeAsync("SetTowMagicProcontractorId", New Object() {userId, contractorId, motorClub, vendorPhone}, Me.SetTowMagicProcontractorIdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The notification is raised only when a handler is attached. Otherwise an error from this
        ''' call is lost.
        ''' </summary>
        Private Sub OnSetTowMagicProcontractorIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetTowMagicProcontractorIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetTowMagicProcontractorIdCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The operation name in this attribute and in the Invoke string below is spelled exactly
        ''' as the service declares it. Changing one without the other breaks the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tows.example/MapContractorToBilliing", RequestNamespace:="http://tows.example/", ResponseNamespace:="http://tows.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub MapContractorToBilliing(ByVal userId As Integer, ByVal contractorId As String, ByVal motorclub As MotorClubSource)
            Me.Invoke("MapContractorToBilliing", New Object() {userId, contractorId, motorclub})
        End Sub
        
        Public Overloads Sub MapContractorToBilliingAsync(ByVal userId As Integer, ByVal contractorId As String, ByVal motorclub As MotorClubSource)
            Me.MapContractorToBilliingAsync(userId, contractorId, motorclub, Nothing)
        End Sub
        
        ''' <summary>
        ''' Arguments go to the service in the order userId, contractorId, motorclub, the same order
        ''' used by the blocking call.
        ''' </summary>
        Public Overloads Sub MapContractorToBilliingAsync(ByVal userId As Integer, ByVal contractorId As String, ByVal motorclub As MotorClubSource, ByVal userState As Object)
            If (Me.MapContractorToBilliingOperationCompleted Is Nothing) Then
                Me.MapContractorToBilliingOperationCompleted = AddressOf Me.OnMapContractorToBilliingOperationCompleted
            End If
            Me.InvokeAsync("MapContractorToBilliing", New Object() {userId, contractorId, motorclub}, Me.MapContractorToBilliingOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The handler gets plain AsyncCompletedEventArgs, so a failure appears only through
        ''' e.Error.
        ''' </summary>
        Private Sub OnMapContractorToBilliingOperationCompleted(ByVal arg As Object)
            If (Not (Me.MapContractorToBilliingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MapContractorToBilliingCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The response element is turned into a CallInfo by XML deserialization, which matches
        ''' child elements by the property names of CallInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tows.example/GetCallInformation", RequestNamespace:="http://tows.example/", ResponseNamespace:="http://tows.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCallInformation(ByVal ddCallId As Integer) As CallInfo
            Dim results() As Object = Me.Invoke("GetCallInformation", New Object() {ddCallId})
            ' This is a reference cast. The object in element 0 was already built as CallInfo by
            ' the deserializer.
            Return CType(results(0),CallInfo)
        End Function
        
        Public Overloads Sub GetCallInformationAsync(ByVal ddCallId As Integer)
            Me.GetCallInformationAsync(ddCallId, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-null userState here must differ from the userState of every pending call on this
        ''' object.
        ''' </summary>
        Public Overloads Sub GetCallInformationAsync(ByVal ddCallId As Integer, ByVal userState As Object)
            If (Me.GetCallInformationOperationCompleted Is Nothing) Then
                Me.GetCallInformationOperationCompleted = AddressOf Me.OnGetCallInformationOperationCompleted
            End If
            Me.InvokeAsync("GetCallInformation", New Object() {ddCallId}, Me.GetCallInformationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' A cancelled call still raises the event, with Cancelled set to True, so handlers must
        ''' check it before reading Result.
        ''' </summary>
        Private Sub OnGetCallInformationOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCallInformationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCallInformationCompleted(Me, New GetCallInformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Date arguments are sent as xsd:dateTime. The serializer writes a UTC offset or
        ''' marker based on each value's Kind, and an Unspecified Kind sends no offset. The service
        ''' therefore sees different instants depending on how the caller built the dates.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tows.example/GetJobImporterFaxCount", RequestNamespace:="http://tows.example/", ResponseNamespace:="http://tows.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetJobImporterFaxCount(ByVal userID As Integer, ByVal startDateTime As Date, ByVal endDateTime As Date) As Integer
            ' The two dates are sent as given. This method does not check that the start comes
            ' before the end.
            Dim results() As Object = Me.Invoke("GetJobImporterFaxCount", New Object() {userID, startDateTime, endDateTime})
            ' The count comes back as element 0 and is unboxed to Integer.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub GetJobImporterFaxCountAsync(ByVal userID As Integer, ByVal startDateTime As Date, ByVal endDateTime As Date)
            Me.GetJobImporterFaxCountAsync(userID, startDateTime, endDateTime, Nothing)
        End Sub
        
        ''' <summary>
        ''' This keeps the same argument order as the blocking call, because the array is matched to
        ''' this method's parameters by position.
        ''' </summary>
        Public Overloads Sub GetJobImporterFaxCountAsync(ByVal userID As Integer, ByVal startDateTime As Date, ByVal endDateTime As Date, ByVal userState As Object)
            If (Me.GetJobImporterFaxCountOperationCompleted Is Nothing) Then
                Me.GetJobImporterFaxCountOperationCompleted = AddressOf Me.OnGetJobImporterFaxCountOperationCompleted
            End If
            Me.InvokeAsync("GetJobImporterFaxCount", New Object() {userID, startDateTime, endDateTime}, Me.GetJobImporterFaxCountOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The results array is passed through unread. The count is unboxed only when a handler
        ''' reads Result.
        ''' </summary>
        Private Sub OnGetJobImporterFaxCountOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetJobImporterFaxCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetJobImporterFaxCountCompleted(Me, New GetJobImporterFaxCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancelling needs the same userState object given to the async call. The cancelled call's
        ''' event then has Cancelled set to True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This forwards unchanged to the base method. Shadows hides the base member but adds
            ' no behaviour.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing URL counts as remote, so the constructor then treats credentials as
                ' explicitly chosen.
                Return false
            End If
            ' A relative or malformed URL throws UriFormatException here, which escapes from the
            ' constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions must hold. A high port on another host, or localhost on a low port,
            ' falls through to False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Response data for GetCallInformation. The property names map to XML element names in the
    ''' service namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tows.example/")>  _
    Public Class CallInfo
        
        ''' <summary>
        ''' When the response omits this element, the value stays at 0.
        ''' </summary>
        Private dDCallIdField As Integer
        
        ''' <summary>
        ''' When the response omits this element, the value stays at the enum member with numeric
        ''' value 0, which is the first member listed in MotorClubSource.
        ''' </summary>
        Private motorClubField As MotorClubSource
        
        ''' <summary>
        ''' This is False whenever the response omits it.
        ''' </summary>
        Private sendCustomerNoticeField As Boolean
        
        ''' <summary>
        ''' These setters store values with no validation. Whatever the response contained, or
        ''' whatever a caller assigns, is kept as is.
        ''' </summary>
        Public Property DDCallId() As Integer
            Get
                Return Me.dDCallIdField
            End Get
            Set
                Me.dDCallIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The XML carries this value as a member name. A name that MotorClubSource does not define
        ''' makes deserialization of the whole response fail.
        ''' </summary>
        Public Property MotorClub() As MotorClubSource
            Get
                Return Me.motorClubField
            End Get
            Set
                Me.motorClubField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This value is sent and read as xsd:boolean text.
        ''' </summary>
        Public Property SendCustomerNotice() As Boolean
            Get
                Return Me.sendCustomerNoticeField
            End Get
            Set
                Me.sendCustomerNoticeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The serializer exchanges these members by name, so renaming one breaks the exchange with the
    ''' service. Reordering them changes only their numeric values inside this program.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.5420"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tows.example/")>  _
    Public Enum MotorClubSource
        
        ''' <summary>
        ''' This member has value 0, so it is the value of a CallInfo whose MotorClub element was
        ''' missing.
        ''' </summary>
        RenbeVio
        
        USAC
        
        GE
        
        CrossCountry
        
        Allstate
        
        GETest
        
        AllstateTest
        
        AAA
        
        Geico
        
        NSD
        
        CoachNet
        
        RoadAmerica
        
        Asurion
        
        Quest
        
        NAC
    End Enum
    
    ''' <summary>
    ''' Handlers of this delegate receive typed arguments whose Result is an Integer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub GetUserProductKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserProductKeyCompletedEventArgs)
    
    ''' <summary>
    ''' Result throws first if the call failed or was cancelled, so check Error and Cancelled before
    ''' reading it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUserProductKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the response values, and the return value is element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only this assembly creates these arguments, from the
        ''' completion callback.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is kept until Result is read, and nothing is unpacked at construction.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A failed call makes this getter throw TargetInvocationException with Error as the inner
        ''' exception. A cancelled call makes it throw InvalidOperationException.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' This unboxes element 0. The getter reaches this line only after the checks above
                ' have passed.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' These handlers get plain AsyncCompletedEventArgs because the operation returns nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub AddTowmagicProContractorCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub SetTowMagicProcontractorIdCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub MapContractorToBilliingCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    ''' <summary>
    ''' Handlers of this delegate receive arguments whose Result is a CallInfo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub GetCallInformationCompletedEventHandler(ByVal sender As Object, ByVal e As GetCallInformationCompletedEventArgs)
    
    ''' <summary>
    ''' This follows the same pattern as GetUserProductKeyCompletedEventArgs, but its Result is
    ''' typed as CallInfo.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCallInformationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result on a failed or cancelled call throws before any cast is tried.
        ''' </summary>
        Public ReadOnly Property Result() As CallInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' This is a reference cast from element 0 to CallInfo.
                Return CType(Me.results(0),CallInfo)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub GetJobImporterFaxCountCompletedEventHandler(ByVal sender As Object, ByVal e As GetJobImporterFaxCountCompletedEventArgs)
    
    ''' <summary>
    ''' This wraps the results of GetJobImporterFaxCount. Its Result throws on failure or
    ''' cancellation, just like the other typed arguments.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetJobImporterFaxCountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Results are stored here and read only in Result.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' This returns the count from the service as Integer after the error and cancellation
        ''' checks.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' This unboxes element 0 of the stored response array.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
End Namespace
