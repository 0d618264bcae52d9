Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace sagepayments.recurring
    
    ''' <summary>
    ''' Client for the RECURRING SOAP binding. Each operation has a blocking function and two Async
    ''' overloads that raise a matching Completed event. Every call sends M_ID and M_KEY first, then
    ''' the operation's own fields in the order its parameters are declared. The endpoint comes from
    ''' application settings when the instance is built and can be changed through Url afterwards.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="RECURRINGSoap", [Namespace]:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING")>  _
    Public Class RECURRING
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' There is one callback field per operation. Each is filled on the first Async call of its
        ''' operation and reused by every later one on this instance.
        ''' </summary>
        Private VIEW_RECURRING_GROUP_LISTINGOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for VIEW_RECURRING_SCHEDULE_LISTING, pointing at
        ''' OnVIEW_RECURRING_SCHEDULE_LISTINGOperationCompleted once set. Only the three-argument
        ''' VIEW_RECURRING_SCHEDULE_LISTINGAsync reads or writes it.
        ''' </summary>
        Private VIEW_RECURRING_SCHEDULE_LISTINGOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for the six-value transaction listing. VIEW_RECURRING_TRANSACTION_LISTINGAsync
        ''' passes it to InvokeAsync, and the handler it targets turns each completion into
        ''' VIEW_RECURRING_TRANSACTION_LISTINGCompleted.
        ''' </summary>
        Private VIEW_RECURRING_TRANSACTION_LISTINGOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Kept apart from the transaction listing field even though both operations send the same
        ''' six values. A completion of one endpoint therefore never raises the other endpoint's
        ''' event.
        ''' </summary>
        Private VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays Nothing on an instance that only uses the blocking
        ''' VIEW_RECURRING_CUSTOMER_LISTING, because the async overload is the only place that
        ''' assigns it.
        ''' </summary>
        Private VIEW_RECURRING_CUSTOMER_LISTINGOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for payer listings. On the async path, the result filtered by CUSTOMER_ID
        ''' reaches callers only through the handler this field points at.
        ''' </summary>
        Private VIEW_RECURRING_PAYER_LISTINGOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for group creation. A group created through the async path reports its DataSet
        ''' only through CREATE_RECURRING_GROUPCompleted, which this delegate leads to.
        ''' </summary>
        Private CREATE_RECURRING_GROUPOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for the 22-value customer creation. Every pending create on this instance
        ''' shares it, so userState is the only thing that tells their completions apart.
        ''' </summary>
        Private CREATE_RECURRING_CUSTOMEROperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for CREATE_RECURRING_BANKCARD_PAYER, targeting
        ''' OnCREATE_RECURRING_BANKCARD_PAYEROperationCompleted and through it
        ''' CREATE_RECURRING_BANKCARD_PAYERCompleted.
        ''' </summary>
        Private CREATE_RECURRING_BANKCARD_PAYEROperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for CREATE_RECURRING_VIRTUALCHECK_PAYER. It is separate from the bank card
        ''' field, so the two payer kinds raise different events even when both are pending at once.
        ''' </summary>
        Private CREATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for GET_RECURRING_EXPIRATION_REPORT. When the report is requested
        ''' asynchronously, this delegate is the only route by which it reaches caller code.
        ''' </summary>
        Private GET_RECURRING_EXPIRATION_REPORTOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for the 13-value CREATE_RECURRING_TRANSACTION, targeting
        ''' OnCREATE_RECURRING_TRANSACTIONOperationCompleted.
        ''' </summary>
        Private CREATE_RECURRING_TRANSACTIONOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for CREATE_RECURRING_MONTHLY_SCHEDULE. It is assigned in the overload that
        ''' takes userState, and the shorter overload funnels into that one.
        ''' </summary>
        Private CREATE_RECURRING_MONTHLY_SCHEDULEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for SEARCH_RECURRING_MONTHLY_SCHEDULE. It is distinct from the monthly create
        ''' field, although both calls share the same four Integer values.
        ''' </summary>
        Private SEARCH_RECURRING_MONTHLY_SCHEDULEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for CREATE_RECURRING_DAILY_SCHEDULE, leading to
        ''' CREATE_RECURRING_DAILY_SCHEDULECompleted.
        ''' </summary>
        Private CREATE_RECURRING_DAILY_SCHEDULEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for the four-value SEARCH_RECURRING_DAILY_SCHEDULE, leading to
        ''' SEARCH_RECURRING_DAILY_SCHEDULECompleted.
        ''' </summary>
        Private SEARCH_RECURRING_DAILY_SCHEDULEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for VIEW_RECURRING_CUSTOMER_DETAIL, the operation that takes CUSTOMER_ID as a
        ''' String. The field itself is typed like all the others, since the delegate never sees the
        ''' parameters.
        ''' </summary>
        Private VIEW_RECURRING_CUSTOMER_DETAILOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for VIEW_RECURRING_PAYER_DETAIL, targeting
        ''' OnVIEW_RECURRING_PAYER_DETAILOperationCompleted.
        ''' </summary>
        Private VIEW_RECURRING_PAYER_DETAILOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for VIEW_RECURRING_TRANSACTION_DETAIL, whose calls carry RECURRING_ID as their
        ''' only key.
        ''' </summary>
        Private VIEW_RECURRING_TRANSACTION_DETAILOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for the 15-value UPDATE_RECURRING_TRANSACTION. It is kept apart from the
        ''' creation field, so updates and creations report through different events.
        ''' </summary>
        Private UPDATE_RECURRING_TRANSACTIONOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for the 23-value UPDATE_RECURRING_CUSTOMER, separate from the customer creation
        ''' field.
        ''' </summary>
        Private UPDATE_RECURRING_CUSTOMEROperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for PAYER_BANKCARD_SALE, leading to PAYER_BANKCARD_SALECompleted.
        ''' </summary>
        Private PAYER_BANKCARD_SALEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for PAYER_BANKCARD_AUTHONLY. It is kept apart from the sale field, so a handler
        ''' on PAYER_BANKCARD_SALECompleted never receives a PAYER_BANKCARD_AUTHONLY result, even
        ''' though both send the same eight values.
        ''' </summary>
        Private PAYER_BANKCARD_AUTHONLYOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for PAYER_VIRTUALCHECK_SALE, leading to PAYER_VIRTUALCHECK_SALECompleted.
        ''' </summary>
        Private PAYER_VIRTUALCHECK_SALEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for UPDATE_RECURRING_BANKCARD_PAYER, whose calls are keyed by PAYER_ID.
        ''' </summary>
        Private UPDATE_RECURRING_BANKCARD_PAYEROperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for UPDATE_RECURRING_VIRTUALCHECK_PAYER, leading to
        ''' UPDATE_RECURRING_VIRTUALCHECK_PAYERCompleted.
        ''' </summary>
        Private UPDATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for SET_RECURRING_START_DATE, leading to SET_RECURRING_START_DATECompleted.
        ''' </summary>
        Private SET_RECURRING_START_DATEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for VIEW_RECURRING_BANKCARD_PROCESSED, a four-value query over StartDate and
        ''' EndDate.
        ''' </summary>
        Private VIEW_RECURRING_BANKCARD_PROCESSEDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for VIEW_BANKCARD_PROCESSED, the five-value query that adds OrderNumber to the
        ''' date range.
        ''' </summary>
        Private VIEW_BANKCARD_PROCESSEDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for VIEW_RECURRING_VIRTUALCHECK_PROCESSED, leading to
        ''' VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompleted.
        ''' </summary>
        Private VIEW_RECURRING_VIRTUALCHECK_PROCESSEDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for VIEW_VIRTUALCHECK_PROCESSED, leading to
        ''' VIEW_VIRTUALCHECK_PROCESSEDCompleted.
        ''' </summary>
        Private VIEW_VIRTUALCHECK_PROCESSEDOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for the 29-value CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTION, which carries
        ''' card data and schedule data in one call.
        ''' </summary>
        Private CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for the 31-value CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTION, which
        ''' carries bank account data and schedule data in one call.
        ''' </summary>
        Private CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Delegate for DELETE_VT_PAYER. It is the one operation whose completion carries a
        ''' Boolean, not a DataSet, inside Results.
        ''' </summary>
        Private DELETE_VT_PAYEROperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is False only while the credentials were switched on automatically by the
        ''' constructor and nobody has assigned UseDefaultCredentials since. The Url setter reads it
        ''' to decide whether those automatic credentials should be dropped.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' Builds the client against the URL stored in settings. A setting that is not an
            ' absolute URI makes New Uri in IsLocalFileSystemWebService throw UriFormatException,
            ' so construction fails with it. A setting left as Nothing yields a client with
            ' default credentials off.
            MyBase.New
            ' The setting is read only here. A later change to the setting does not reach an
            ' instance that already exists; assign Url to move it. This assignment runs the
            ' shadowed setter below.
            Me.Url = My.MySettings.Default.RenbeVio_Accounting_sagepayments_recurring_RECURRING
            ' A localhost endpoint on port 1024 or above counts as local. It gets the Windows
            ' credentials of the current user without the caller asking for them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which also stores
                ' True in useDefaultCredentialsSetExplicitly.
                Me.UseDefaultCredentials = true
                ' This must stay after the line above, because it undoes the True that setter just
                ' stored. The credentials then count as automatic, and the Url setter may switch
                ' them off again when the endpoint moves to a non-local host.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting URL sets the flag to True. From then on, Url changes never
                ' touch UseDefaultCredentials, even if the endpoint goes to localhost and back.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that a move away from a local endpoint can drop the credentials
        ''' the constructor turned on by itself. Code that holds this object as
        ''' SoapHttpClientProtocol reaches the base property instead and skips that logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' No separate copy of the URL is kept here. Reading through this class or through
                ' the base type returns the same stored value.
                Return MyBase.Url
            End Get
            Set
                ' The three tests short-circuit from left to right. For example, after the
                ' constructor starts on localhost port 8080, credentials are on and the flag is
                ' False. A new URL on another host at port 443 passes all three tests, so the
                ' credentials are cleared. A new URL on localhost port 9090 fails the last test,
                ' so they stay on. If the stored URL is not local, the other two tests never run.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Only the base property is written here, so the flag keeps its value of
                    ' False.
                    MyBase.UseDefaultCredentials = false
                End If
                ' This runs last on purpose. Storing the new URL before the check would make the
                ' old-URL test see the new value, and automatic credentials would never be
                ' cleared.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment here, even of the value already in place, marks the choice as explicit.
        ''' After that, the Url setter leaves the credentials alone.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base value. The result therefore reflects both assignments made here
                ' and the one the Url setter makes directly on the base.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' The base value is written first, and the flag is raised only once the value is
                ' in place.
                MyBase.UseDefaultCredentials = value
                ' This runs for False as well as True. Assigning False after the constructor's
                ' automatic True still marks the choice as explicit. The Url setter never turns
                ' credentials on, so this setter, which the constructor also uses, is the only
                ' place in the class that does.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event VIEW_RECURRING_GROUP_LISTINGCompleted As VIEW_RECURRING_GROUP_LISTINGCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_SCHEDULE_LISTINGCompleted As VIEW_RECURRING_SCHEDULE_LISTINGCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_TRANSACTION_LISTINGCompleted As VIEW_RECURRING_TRANSACTION_LISTINGCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompleted As VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_CUSTOMER_LISTINGCompleted As VIEW_RECURRING_CUSTOMER_LISTINGCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_PAYER_LISTINGCompleted As VIEW_RECURRING_PAYER_LISTINGCompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_GROUPCompleted As CREATE_RECURRING_GROUPCompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_CUSTOMERCompleted As CREATE_RECURRING_CUSTOMERCompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_BANKCARD_PAYERCompleted As CREATE_RECURRING_BANKCARD_PAYERCompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_VIRTUALCHECK_PAYERCompleted As CREATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventHandler
        
        '''<remarks/>
        Public Event GET_RECURRING_EXPIRATION_REPORTCompleted As GET_RECURRING_EXPIRATION_REPORTCompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_TRANSACTIONCompleted As CREATE_RECURRING_TRANSACTIONCompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_MONTHLY_SCHEDULECompleted As CREATE_RECURRING_MONTHLY_SCHEDULECompletedEventHandler
        
        '''<remarks/>
        Public Event SEARCH_RECURRING_MONTHLY_SCHEDULECompleted As SEARCH_RECURRING_MONTHLY_SCHEDULECompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_DAILY_SCHEDULECompleted As CREATE_RECURRING_DAILY_SCHEDULECompletedEventHandler
        
        '''<remarks/>
        Public Event SEARCH_RECURRING_DAILY_SCHEDULECompleted As SEARCH_RECURRING_DAILY_SCHEDULECompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_CUSTOMER_DETAILCompleted As VIEW_RECURRING_CUSTOMER_DETAILCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_PAYER_DETAILCompleted As VIEW_RECURRING_PAYER_DETAILCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_TRANSACTION_DETAILCompleted As VIEW_RECURRING_TRANSACTION_DETAILCompletedEventHandler
        
        '''<remarks/>
        Public Event UPDATE_RECURRING_TRANSACTIONCompleted As UPDATE_RECURRING_TRANSACTIONCompletedEventHandler
        
        '''<remarks/>
        Public Event UPDATE_RECURRING_CUSTOMERCompleted As UPDATE_RECURRING_CUSTOMERCompletedEventHandler
        
        '''<remarks/>
        Public Event PAYER_BANKCARD_SALECompleted As PAYER_BANKCARD_SALECompletedEventHandler
        
        '''<remarks/>
        Public Event PAYER_BANKCARD_AUTHONLYCompleted As PAYER_BANKCARD_AUTHONLYCompletedEventHandler
        
        '''<remarks/>
        Public Event PAYER_VIRTUALCHECK_SALECompleted As PAYER_VIRTUALCHECK_SALECompletedEventHandler
        
        '''<remarks/>
        Public Event UPDATE_RECURRING_BANKCARD_PAYERCompleted As UPDATE_RECURRING_BANKCARD_PAYERCompletedEventHandler
        
        '''<remarks/>
        Public Event UPDATE_RECURRING_VIRTUALCHECK_PAYERCompleted As UPDATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventHandler
        
        '''<remarks/>
        Public Event SET_RECURRING_START_DATECompleted As SET_RECURRING_START_DATECompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_BANKCARD_PROCESSEDCompleted As VIEW_RECURRING_BANKCARD_PROCESSEDCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_BANKCARD_PROCESSEDCompleted As VIEW_BANKCARD_PROCESSEDCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompleted As VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompletedEventHandler
        
        '''<remarks/>
        Public Event VIEW_VIRTUALCHECK_PROCESSEDCompleted As VIEW_VIRTUALCHECK_PROCESSEDCompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompleted As CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompletedEventHandler
        
        '''<remarks/>
        Public Event CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompleted As CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompletedEventHandler
        
        '''<remarks/>
        Public Event DELETE_VT_PAYERCompleted As DELETE_VT_PAYERCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_GROUP_LISTING", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_GROUP_LISTING(ByVal M_ID As String, ByVal M_KEY As String) As System.Data.DataSet
            ' Invoke finds this function by the name in the string and serializes the array
            ' against its parameter list. The string must equal the function name, and the array
            ' must hold the parameters in their declared order. In this wrapped literal style,
            ' each parameter name becomes the element name sent to the service. A SOAP fault from
            ' the service arrives here as a SoapException.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_GROUP_LISTING", New Object() {M_ID, M_KEY})
            ' Returns the DataSet from the response. If results(0) is Nothing, CType yields
            ' Nothing, so check before reading Tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_GROUP_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String)
            ' Passes Nothing as userState, so the Completed handler cannot tell this call apart
            ' from other calls started the same way.
            Me.VIEW_RECURRING_GROUP_LISTINGAsync(M_ID, M_KEY, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_GROUP_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal userState As Object)
            ' The delegate is built once and then shared by every pending group listing call on
            ' this instance.
            If (Me.VIEW_RECURRING_GROUP_LISTINGOperationCompleted Is Nothing) Then
                ' The handler named here is private and reached only through this field. A group
                ' listing's completion therefore always passes through
                ' OnVIEW_RECURRING_GROUP_LISTINGOperationCompleted before any caller code sees it.
                Me.VIEW_RECURRING_GROUP_LISTINGOperationCompleted = AddressOf Me.OnVIEW_RECURRING_GROUP_LISTINGOperationCompleted
            End If
            ' Returns before any response arrives. InvokeAsync looks up the blocking function by
            ' this name, so renaming VIEW_RECURRING_GROUP_LISTING breaks this overload too. A
            ' userState that is not Nothing must differ from that of every call still pending on
            ' this instance, or the base class throws.
            Me.InvokeAsync("VIEW_RECURRING_GROUP_LISTING", New Object() {M_ID, M_KEY}, Me.VIEW_RECURRING_GROUP_LISTINGOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs through the SendOrPostCallback, which the base class posts to the synchronization
        ''' context that was current when the call started. In a forms application, handlers
        ''' therefore run on the thread that made the call.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_GROUP_LISTINGOperationCompleted(ByVal arg As Object)
            ' VIEW_RECURRING_GROUP_LISTINGCompletedEvent is the hidden delegate field Visual Basic
            ' creates for the event. With no handler attached, both the result and any error are
            ' discarded without notice.
            If (Not (Me.VIEW_RECURRING_GROUP_LISTINGCompletedEvent) Is Nothing) Then
                ' The base class hands this delegate an InvokeCompletedEventArgs, so this cast
                ' meets no other type while the field is only passed to InvokeAsync above. The
                ' cast is skipped entirely when no handler is attached.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState come from the base arguments. When Error
                ' is set, the results should not be read as data.
                RaiseEvent VIEW_RECURRING_GROUP_LISTINGCompleted(Me, New VIEW_RECURRING_GROUP_LISTINGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_SCHEDULE_LISTING", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_SCHEDULE_LISTING(ByVal M_ID As String, ByVal M_KEY As String) As System.Data.DataSet
            ' Sends the same two values as the group listing; only the operation name differs. The
            ' response shape is whatever DataSet the service returns for schedules.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_SCHEDULE_LISTING", New Object() {M_ID, M_KEY})
            ' No parameter is ByRef, so results holds only the response's return value. Index 0 is
            ' the whole schedule listing, either as a DataSet or as Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_SCHEDULE_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String)
            ' The base checks only userState objects that are not Nothing for duplicates. Any
            ' number of schedule listings can therefore be started through this overload while
            ' earlier ones are still pending.
            Me.VIEW_RECURRING_SCHEDULE_LISTINGAsync(M_ID, M_KEY, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_SCHEDULE_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal userState As Object)
            ' This field is separate from the group listing one, so each operation keeps its own
            ' callback.
            If (Me.VIEW_RECURRING_SCHEDULE_LISTINGOperationCompleted Is Nothing) Then
                ' Made on first use, not in the constructor. An instance that never starts a
                ' schedule listing asynchronously never allocates this delegate.
                Me.VIEW_RECURRING_SCHEDULE_LISTINGOperationCompleted = AddressOf Me.OnVIEW_RECURRING_SCHEDULE_LISTINGOperationCompleted
            End If
            ' On this path a SOAP fault or network failure does not throw here. It comes back
            ' later as Error on VIEW_RECURRING_SCHEDULE_LISTINGCompleted.
            Me.InvokeAsync("VIEW_RECURRING_SCHEDULE_LISTING", New Object() {M_ID, M_KEY}, Me.VIEW_RECURRING_SCHEDULE_LISTINGOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Reached once for each schedule listing started on this instance that finishes or is
        ''' cancelled, whatever userState it carried.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_SCHEDULE_LISTINGOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the schedule listing result is discarded.
            If (Not (Me.VIEW_RECURRING_SCHEDULE_LISTINGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Sender is Me, so a handler attached to several client instances can tell from
                ' sender which one finished.
                RaiseEvent VIEW_RECURRING_SCHEDULE_LISTINGCompleted(Me, New VIEW_RECURRING_SCHEDULE_LISTINGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_TRANSACTION_LISTING", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_TRANSACTION_LISTING(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal SORT As Integer) As System.Data.DataSet
            ' ACTIVE, GROUP_ID, SCHEDULE_ID and SORT are Integers and cannot be Nothing. Each is
            ' always sent as a number, and one left at its default goes out as 0. The order here
            ' must match the declared parameters exactly.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_TRANSACTION_LISTING", New Object() {M_ID, M_KEY, ACTIVE, GROUP_ID, SCHEDULE_ID, SORT})
            ' The blocking call waits up to the Timeout inherited from the base class, 100,000
            ' milliseconds unless changed. After that it throws WebException instead of returning.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_TRANSACTION_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal SORT As Integer)
            ' All six values pass through unchanged. The only addition is Nothing as userState,
            ' which makes this a seven-argument call on the overload below.
            Me.VIEW_RECURRING_TRANSACTION_LISTINGAsync(M_ID, M_KEY, ACTIVE, GROUP_ID, SCHEDULE_ID, SORT, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_TRANSACTION_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal SORT As Integer, ByVal userState As Object)
            ' Tested on every async transaction listing, but True only for the first one started
            ' on this instance.
            If (Me.VIEW_RECURRING_TRANSACTION_LISTINGOperationCompleted Is Nothing) Then
                Me.VIEW_RECURRING_TRANSACTION_LISTINGOperationCompleted = AddressOf Me.OnVIEW_RECURRING_TRANSACTION_LISTINGOperationCompleted
            End If
            ' Sends the same six values in the same order as the blocking call. The sync and async
            ' paths cannot drift apart as long as both arrays are kept identical.
            Me.InvokeAsync("VIEW_RECURRING_TRANSACTION_LISTING", New Object() {M_ID, M_KEY, ACTIVE, GROUP_ID, SCHEDULE_ID, SORT}, Me.VIEW_RECURRING_TRANSACTION_LISTINGOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The handler's only input is arg, and the six filter values are not carried back in it.
        ''' Which listing finished has to be read from UserState.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_TRANSACTION_LISTINGOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_TRANSACTION_LISTINGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is True only when CancelAsync was called with this listing's userState
                ' before the reply arrived. Error and UserState pass through from the base
                ' arguments unchanged.
                RaiseEvent VIEW_RECURRING_TRANSACTION_LISTINGCompleted(Me, New VIEW_RECURRING_TRANSACTION_LISTINGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_TRANSACTION_LISTING_DEPRECIATED", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATED(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal SORT As Integer) As System.Data.DataSet
            ' The operation name, spelling included, must match the service's exactly. The call
            ' takes the same six values in the same order as VIEW_RECURRING_TRANSACTION_LISTING.
            ' It is a separate endpoint, so the two may return different tables.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATED", New Object() {M_ID, M_KEY, ACTIVE, GROUP_ID, SCHEDULE_ID, SORT})
            ' results(0) is read exactly as in VIEW_RECURRING_TRANSACTION_LISTING. Only the
            ' operation name given to Invoke differs, and with it the SOAPAction that the
            ' attribute above supplies.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal SORT As Integer)
            ' Forwards all six filters with userState set to Nothing. Every completion of a call
            ' started this way reports UserState as Nothing.
            Me.VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDAsync(M_ID, M_KEY, ACTIVE, GROUP_ID, SCHEDULE_ID, SORT, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal SORT As Integer, ByVal userState As Object)
            ' This field is not shared with VIEW_RECURRING_TRANSACTION_LISTING. The first async
            ' call of each operation builds its own delegate.
            If (Me.VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDOperationCompleted Is Nothing) Then
                Me.VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDOperationCompleted = AddressOf Me.OnVIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDOperationCompleted
            End If
            ' Keep this array in step with the blocking call above whenever a parameter changes.
            Me.InvokeAsync("VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATED", New Object() {M_ID, M_KEY, ACTIVE, GROUP_ID, SCHEDULE_ID, SORT}, Me.VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives completions only for calls started through
        ''' VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDAsync, never for those of the similarly
        ''' named listing.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises only the _DEPRECIATED event. Handlers attached to
                ' VIEW_RECURRING_TRANSACTION_LISTINGCompleted are not called for these calls.
                RaiseEvent VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompleted(Me, New VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_CUSTOMER_LISTING", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_CUSTOMER_LISTING(ByVal M_ID As String, ByVal M_KEY As String) As System.Data.DataSet
            ' Takes only the two values common to every call and returns the customer list as a
            ' DataSet, or Nothing when the response holds none.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_CUSTOMER_LISTING", New Object() {M_ID, M_KEY})
            ' The cast adds no conversion. The serializer has already produced a DataSet for the
            ' return element, or Nothing when the reply holds no such element.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_CUSTOMER_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String)
            ' Forwards only M_ID and M_KEY, with Nothing appended as userState.
            Me.VIEW_RECURRING_CUSTOMER_LISTINGAsync(M_ID, M_KEY, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_CUSTOMER_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal userState As Object)
            If (Me.VIEW_RECURRING_CUSTOMER_LISTINGOperationCompleted Is Nothing) Then
                ' After this assignment, the test above is False for every later customer listing,
                ' so each InvokeAsync receives this same delegate.
                Me.VIEW_RECURRING_CUSTOMER_LISTINGOperationCompleted = AddressOf Me.OnVIEW_RECURRING_CUSTOMER_LISTINGOperationCompleted
            End If
            ' The customer listing shares nothing with other operations except the instance. A
            ' cancel by userState affects only the call that carries that object.
            Me.InvokeAsync("VIEW_RECURRING_CUSTOMER_LISTING", New Object() {M_ID, M_KEY}, Me.VIEW_RECURRING_CUSTOMER_LISTINGOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs on the synchronization context captured when the call started. With no such
        ''' context, as in a console program, it runs on a thread-pool thread, so handlers there
        ''' must not assume any particular thread.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_CUSTOMER_LISTINGOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_CUSTOMER_LISTINGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised whether the call succeeded or failed. A handler has to look at Error
                ' before it uses the listing.
                RaiseEvent VIEW_RECURRING_CUSTOMER_LISTINGCompleted(Me, New VIEW_RECURRING_CUSTOMER_LISTINGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_PAYER_LISTING", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_PAYER_LISTING(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer) As System.Data.DataSet
            ' CUSTOMER_ID is an Integer here and always goes out as a number, so 0 is sent when
            ' the caller passes nothing else.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_PAYER_LISTING", New Object() {M_ID, M_KEY, CUSTOMER_ID})
            ' Invoke throws a SoapException on a fault before this line runs. Reaching it means
            ' the service answered normally, though the DataSet may still be Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_PAYER_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer)
            ' CUSTOMER_ID is forwarded as given, followed by Nothing as userState.
            Me.VIEW_RECURRING_PAYER_LISTINGAsync(M_ID, M_KEY, CUSTOMER_ID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_PAYER_LISTINGAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal userState As Object)
            If (Me.VIEW_RECURRING_PAYER_LISTINGOperationCompleted Is Nothing) Then
                ' Filled once. A later call with a different CUSTOMER_ID reuses this delegate, so
                ' the delegate says nothing about which customer a completion belongs to; pass
                ' userState for that.
                Me.VIEW_RECURRING_PAYER_LISTINGOperationCompleted = AddressOf Me.OnVIEW_RECURRING_PAYER_LISTINGOperationCompleted
            End If
            ' Same three values as the blocking call, in the same order.
            Me.InvokeAsync("VIEW_RECURRING_PAYER_LISTING", New Object() {M_ID, M_KEY, CUSTOMER_ID}, Me.VIEW_RECURRING_PAYER_LISTINGOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is typed Object because SendOrPostCallback takes Object. Its real type is recovered
        ''' below.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_PAYER_LISTINGOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_PAYER_LISTINGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The arguments object is built only here, after the handler test, so nothing is
                ' allocated when no handler is attached.
                RaiseEvent VIEW_RECURRING_PAYER_LISTINGCompleted(Me, New VIEW_RECURRING_PAYER_LISTINGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_GROUP", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_GROUP(ByVal M_ID As String, ByVal M_KEY As String, ByVal GROUP_DESCRIPTION As String) As System.Data.DataSet
            ' GROUP_DESCRIPTION is passed as given. No trimming or length check happens on this
            ' side, so limits are enforced only by the service's reply.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_GROUP", New Object() {M_ID, M_KEY, GROUP_DESCRIPTION})
            ' This class reads nothing out of the returned DataSet. Callers extract whatever they
            ' need from it, such as an identifier to pass to a later call.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_GROUPAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal GROUP_DESCRIPTION As String)
            ' GROUP_DESCRIPTION passes through as given, with Nothing appended as userState.
            Me.CREATE_RECURRING_GROUPAsync(M_ID, M_KEY, GROUP_DESCRIPTION, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_GROUPAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal GROUP_DESCRIPTION As String, ByVal userState As Object)
            If (Me.CREATE_RECURRING_GROUPOperationCompleted Is Nothing) Then
                ' This is the only place the field is assigned. The shorter overload reaches it by
                ' forwarding.
                Me.CREATE_RECURRING_GROUPOperationCompleted = AddressOf Me.OnCREATE_RECURRING_GROUPOperationCompleted
            End If
            ' The description is captured in the array now, so changing the caller's variable
            ' after this line does not change what is sent.
            Me.InvokeAsync("CREATE_RECURRING_GROUP", New Object() {M_ID, M_KEY, GROUP_DESCRIPTION}, Me.CREATE_RECURRING_GROUPOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles every async group creation on this instance that finishes or is cancelled.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_GROUPOperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_GROUPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' When the caller passed the description, or an object holding it, as userState,
                ' the handler can match this completion to the group it asked for.
                RaiseEvent CREATE_RECURRING_GROUPCompleted(Me, New CREATE_RECURRING_GROUPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_CUSTOMER", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_CUSTOMER(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_TYPE As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal TELEPHONE As String, ByVal FAX As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal HOLD As Integer, ByVal HOLD_MESSAGE As String, ByVal REFERENCE As String) As System.Data.DataSet
            ' This sends 22 values, and every customer field goes on each create; there are no
            ' optional overloads. Two String arguments swapped at the call site still compile and
            ' go out under each other's element names. Check the order against the declared
            ' parameters when calling.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_CUSTOMER", New Object() {M_ID, M_KEY, CUSTOMER_TYPE, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, TELEPHONE, FAX, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, HOLD, HOLD_MESSAGE, REFERENCE})
            ' In this array, for example, FIRST_NAME is index 3 and REFERENCE is index 21, the
            ' last of 22. The service sees each value under the element name of the parameter
            ' declared at the same position.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_CUSTOMERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_TYPE As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal TELEPHONE As String, ByVal FAX As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal HOLD As Integer, ByVal HOLD_MESSAGE As String, ByVal REFERENCE As String)
            ' Forwards all 22 customer values in their declared order, then Nothing as userState,
            ' for 23 arguments in all.
            Me.CREATE_RECURRING_CUSTOMERAsync(M_ID, M_KEY, CUSTOMER_TYPE, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, TELEPHONE, FAX, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, HOLD, HOLD_MESSAGE, REFERENCE, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_CUSTOMERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_TYPE As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal TELEPHONE As String, ByVal FAX As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal HOLD As Integer, ByVal HOLD_MESSAGE As String, ByVal REFERENCE As String, ByVal userState As Object)
            If (Me.CREATE_RECURRING_CUSTOMEROperationCompleted Is Nothing) Then
                ' Every pending customer creation on this instance shares this delegate. To match
                ' results to requests, give each call its own userState.
                Me.CREATE_RECURRING_CUSTOMEROperationCompleted = AddressOf Me.OnCREATE_RECURRING_CUSTOMEROperationCompleted
            End If
            ' The array must list the same 22 values in the same order as the blocking call.
            ' Inserting a field in one and not the other changes what one path sends.
            Me.InvokeAsync("CREATE_RECURRING_CUSTOMER", New Object() {M_ID, M_KEY, CUSTOMER_TYPE, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, TELEPHONE, FAX, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, HOLD, HOLD_MESSAGE, REFERENCE}, Me.CREATE_RECURRING_CUSTOMEROperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' A creation that the service rejects with a SOAP fault still ends here. The fault arrives
        ''' in Error instead of being thrown.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_CUSTOMEROperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_CUSTOMERCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' When the call was started on a forms thread, this event fires on that thread, so
                ' a handler can update controls directly.
                RaiseEvent CREATE_RECURRING_CUSTOMERCompleted(Me, New CREATE_RECURRING_CUSTOMERCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_BANKCARD_PAYER", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_BANKCARD_PAYER(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String) As System.Data.DataSet
            ' Card data goes as plain Strings, in the order CARDNUMBER, CARD_EXP_MONTH,
            ' CARD_EXP_YEAR, at the end of the array. The month and year are sent exactly as the
            ' caller formats them, since nothing is padded or parsed here.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_BANKCARD_PAYER", New Object() {M_ID, M_KEY, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR})
            ' No code on this side looks at CARDNUMBER, CARD_EXP_MONTH or CARD_EXP_YEAR. Any
            ' problem with them can only be reported by the service, and a fault arrives as a
            ' SoapException thrown by Invoke before this line.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_BANKCARD_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String)
            ' Forwards the 20 values with Nothing as userState. The card values travel alongside
            ' the rest as plain Strings.
            Me.CREATE_RECURRING_BANKCARD_PAYERAsync(M_ID, M_KEY, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_BANKCARD_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String, ByVal userState As Object)
            If (Me.CREATE_RECURRING_BANKCARD_PAYEROperationCompleted Is Nothing) Then
                ' Assigned only here. Until the first async bank card payer creation, the field is
                ' Nothing and the test above is True.
                Me.CREATE_RECURRING_BANKCARD_PAYEROperationCompleted = AddressOf Me.OnCREATE_RECURRING_BANKCARD_PAYEROperationCompleted
            End If
            ' Same 20 values as the blocking call. CUSTOMER_ID comes third and ties the new payer
            ' to an existing customer.
            Me.InvokeAsync("CREATE_RECURRING_BANKCARD_PAYER", New Object() {M_ID, M_KEY, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR}, Me.CREATE_RECURRING_BANKCARD_PAYEROperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of CREATE_RECURRING_BANKCARD_PAYERAsync only. Virtual check payers
        ''' have their own handler below.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_BANKCARD_PAYEROperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_BANKCARD_PAYERCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' An exception thrown by a handler is not caught here. It escapes on whichever
                ' thread runs this callback.
                RaiseEvent CREATE_RECURRING_BANKCARD_PAYERCompleted(Me, New CREATE_RECURRING_BANKCARD_PAYERCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_VIRTUALCHECK_PAYER", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_VIRTUALCHECK_PAYER(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal RTE As String, ByVal ACCOUNT As String, ByVal ACCOUNT_TYPE As String) As System.Data.DataSet
            ' The bank fields come last, in the order RTE, ACCOUNT, ACCOUNT_TYPE. The update call
            ' below uses different names and a different order (ACCOUNT_TYPE, ROUTING_NUMBER,
            ' ACCOUNT_NUMBER), so code that builds both calls cannot reuse one argument list.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_VIRTUALCHECK_PAYER", New Object() {M_ID, M_KEY, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, RTE, ACCOUNT, ACCOUNT_TYPE})
            ' This class keeps no reference to the returned DataSet, which belongs to the caller
            ' from this point on.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_VIRTUALCHECK_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal RTE As String, ByVal ACCOUNT As String, ByVal ACCOUNT_TYPE As String)
            ' Forwards the 20 values, bank fields last, with Nothing as userState.
            Me.CREATE_RECURRING_VIRTUALCHECK_PAYERAsync(M_ID, M_KEY, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, RTE, ACCOUNT, ACCOUNT_TYPE, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_VIRTUALCHECK_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal RTE As String, ByVal ACCOUNT As String, ByVal ACCOUNT_TYPE As String, ByVal userState As Object)
            If (Me.CREATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted Is Nothing) Then
                ' After the first async virtual check payer creation, this delegate is reused for
                ' every later one on this instance.
                Me.CREATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted = AddressOf Me.OnCREATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted
            End If
            ' Same 20 values as the blocking call, with the bank fields still last.
            Me.InvokeAsync("CREATE_RECURRING_VIRTUALCHECK_PAYER", New Object() {M_ID, M_KEY, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, RTE, ACCOUNT, ACCOUNT_TYPE}, Me.CREATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of CREATE_RECURRING_VIRTUALCHECK_PAYERAsync only.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_VIRTUALCHECK_PAYERCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' RaiseEvent checks for handlers again on its own, so a handler removed after the
                ' test above causes no error.
                RaiseEvent CREATE_RECURRING_VIRTUALCHECK_PAYERCompleted(Me, New CREATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/GET_RECURRING_E"& _ 
            "XPIRATION_REPORT", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GET_RECURRING_EXPIRATION_REPORT(ByVal M_ID As String, ByVal M_KEY As String) As System.Data.DataSet
            ' Takes only the two common values and returns the report as a DataSet, or Nothing if
            ' the response holds none.
            Dim results() As Object = Me.Invoke("GET_RECURRING_EXPIRATION_REPORT", New Object() {M_ID, M_KEY})
            ' The SOAPAction sent with this call is the namespace followed by
            ' /GET_RECURRING_EXPIRATION_REPORT. The attribute splits that literal over two lines,
            ' and the & joins it back together.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GET_RECURRING_EXPIRATION_REPORTAsync(ByVal M_ID As String, ByVal M_KEY As String)
            ' Forwards M_ID and M_KEY with Nothing as userState. Reports requested this way cannot
            ' be cancelled one at a time.
            Me.GET_RECURRING_EXPIRATION_REPORTAsync(M_ID, M_KEY, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GET_RECURRING_EXPIRATION_REPORTAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal userState As Object)
            If (Me.GET_RECURRING_EXPIRATION_REPORTOperationCompleted Is Nothing) Then
                ' Built once and then reused for each async expiration report on this instance.
                Me.GET_RECURRING_EXPIRATION_REPORTOperationCompleted = AddressOf Me.OnGET_RECURRING_EXPIRATION_REPORTOperationCompleted
            End If
            ' The report arrives only through GET_RECURRING_EXPIRATION_REPORTCompleted. Without a
            ' handler, nothing reads it.
            Me.InvokeAsync("GET_RECURRING_EXPIRATION_REPORT", New Object() {M_ID, M_KEY}, Me.GET_RECURRING_EXPIRATION_REPORTOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives every finished or cancelled expiration report request started asynchronously on
        ''' this instance.
        ''' </summary>
        Private Sub OnGET_RECURRING_EXPIRATION_REPORTOperationCompleted(ByVal arg As Object)
            If (Not (Me.GET_RECURRING_EXPIRATION_REPORTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Several handlers attached to GET_RECURRING_EXPIRATION_REPORTCompleted are called
                ' one after another, in the order they were attached, all with the same arguments
                ' object.
                RaiseEvent GET_RECURRING_EXPIRATION_REPORTCompleted(Me, New GET_RECURRING_EXPIRATION_REPORTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_TRANSACTION", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_TRANSACTION(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String) As System.Data.DataSet
            ' AMOUNT is a Double and is written by XML serialization in invariant form, whatever
            ' the thread culture. For example, 19.5 goes out as 19.5, never 19,5. GROUP_ID and
            ' SCHEDULE_ID must name records that already exist, since nothing here checks them.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_TRANSACTION", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS})
            ' For example, AMOUNT is index 6 and INDEFINITE is index 9 of the 13 entries. The
            ' Double 19.99 is written as 19.99 by XML serialization, because that round-trip
            ' format keeps every digit that identifies the value.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_TRANSACTIONAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String)
            ' Forwards all 13 values unchanged, AMOUNT included, with Nothing as userState.
            Me.CREATE_RECURRING_TRANSACTIONAsync(M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_TRANSACTIONAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String, ByVal userState As Object)
            If (Me.CREATE_RECURRING_TRANSACTIONOperationCompleted Is Nothing) Then
                ' Until this runs, no delegate exists for transaction creation. The first async
                ' creation builds it here.
                Me.CREATE_RECURRING_TRANSACTIONOperationCompleted = AddressOf Me.OnCREATE_RECURRING_TRANSACTIONOperationCompleted
            End If
            ' Same 13 values as the blocking call. AMOUNT keeps its Double type inside the Object
            ' array and is formatted only when serialized.
            Me.InvokeAsync("CREATE_RECURRING_TRANSACTION", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS}, Me.CREATE_RECURRING_TRANSACTIONOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of CREATE_RECURRING_TRANSACTIONAsync, whether the call succeeded,
        ''' failed or was cancelled.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_TRANSACTIONOperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_TRANSACTIONCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A transaction creation that fails on the network arrives with Error set. A
                ' handler that checks only Cancelled would take a failed call for a successful
                ' one.
                RaiseEvent CREATE_RECURRING_TRANSACTIONCompleted(Me, New CREATE_RECURRING_TRANSACTIONCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_MONTHLY_SCHEDULE", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_MONTHLY_SCHEDULE(ByVal M_ID As String, ByVal M_KEY As String, ByVal SCHEDULE_DESCRIPTION As String, ByVal MONTHLY_INTERVAL As Integer, ByVal DAY_OF_MONTH As Integer, ByVal NON_BUSINESS_DAYS As Integer, ByVal START_OFFSET As Integer) As System.Data.DataSet
            ' Sends seven values, with SCHEDULE_DESCRIPTION third and the four Integers after it.
            ' SEARCH_RECURRING_MONTHLY_SCHEDULE takes the same four Integers in the same order,
            ' without the description.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_MONTHLY_SCHEDULE", New Object() {M_ID, M_KEY, SCHEDULE_DESCRIPTION, MONTHLY_INTERVAL, DAY_OF_MONTH, NON_BUSINESS_DAYS, START_OFFSET})
            ' In this array, START_OFFSET is index 6, the last of seven. MONTHLY_INTERVAL at index
            ' 3 is the first of the four Integers that the monthly search also sends.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_MONTHLY_SCHEDULEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal SCHEDULE_DESCRIPTION As String, ByVal MONTHLY_INTERVAL As Integer, ByVal DAY_OF_MONTH As Integer, ByVal NON_BUSINESS_DAYS As Integer, ByVal START_OFFSET As Integer)
            ' Forwards the description and the four Integers with Nothing as userState.
            Me.CREATE_RECURRING_MONTHLY_SCHEDULEAsync(M_ID, M_KEY, SCHEDULE_DESCRIPTION, MONTHLY_INTERVAL, DAY_OF_MONTH, NON_BUSINESS_DAYS, START_OFFSET, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_MONTHLY_SCHEDULEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal SCHEDULE_DESCRIPTION As String, ByVal MONTHLY_INTERVAL As Integer, ByVal DAY_OF_MONTH As Integer, ByVal NON_BUSINESS_DAYS As Integer, ByVal START_OFFSET As Integer, ByVal userState As Object)
            If (Me.CREATE_RECURRING_MONTHLY_SCHEDULEOperationCompleted Is Nothing) Then
                ' Assigned on the first async monthly schedule creation and reused afterwards.
                Me.CREATE_RECURRING_MONTHLY_SCHEDULEOperationCompleted = AddressOf Me.OnCREATE_RECURRING_MONTHLY_SCHEDULEOperationCompleted
            End If
            ' Same seven values as the blocking call.
            Me.InvokeAsync("CREATE_RECURRING_MONTHLY_SCHEDULE", New Object() {M_ID, M_KEY, SCHEDULE_DESCRIPTION, MONTHLY_INTERVAL, DAY_OF_MONTH, NON_BUSINESS_DAYS, START_OFFSET}, Me.CREATE_RECURRING_MONTHLY_SCHEDULEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of CREATE_RECURRING_MONTHLY_SCHEDULEAsync only. The monthly search
        ''' has its own handler.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_MONTHLY_SCHEDULEOperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_MONTHLY_SCHEDULECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is the object the caller passed, unchanged. It is the only link
                ' between this completion and the schedule values that were sent.
                RaiseEvent CREATE_RECURRING_MONTHLY_SCHEDULECompleted(Me, New CREATE_RECURRING_MONTHLY_SCHEDULECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/SEARCH_RECURRIN"& _ 
            "G_MONTHLY_SCHEDULE", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SEARCH_RECURRING_MONTHLY_SCHEDULE(ByVal M_ID As String, ByVal M_KEY As String, ByVal MONTHLY_INTERVAL As Integer, ByVal DAY_OF_MONTH As Integer, ByVal NON_BUSINESS_DAYS As Integer, ByVal START_OFFSET As Integer) As System.Data.DataSet
            ' The four Integers match the create call's, in order MONTHLY_INTERVAL, DAY_OF_MONTH,
            ' NON_BUSINESS_DAYS, START_OFFSET. Keep that order if either call changes.
            Dim results() As Object = Me.Invoke("SEARCH_RECURRING_MONTHLY_SCHEDULE", New Object() {M_ID, M_KEY, MONTHLY_INTERVAL, DAY_OF_MONTH, NON_BUSINESS_DAYS, START_OFFSET})
            ' Each Integer is sent even when it is 0. A search that should ignore a value still
            ' sends 0 for it, and how the service treats 0 is decided on its side.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SEARCH_RECURRING_MONTHLY_SCHEDULEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal MONTHLY_INTERVAL As Integer, ByVal DAY_OF_MONTH As Integer, ByVal NON_BUSINESS_DAYS As Integer, ByVal START_OFFSET As Integer)
            ' Forwards the four Integers with Nothing as userState.
            Me.SEARCH_RECURRING_MONTHLY_SCHEDULEAsync(M_ID, M_KEY, MONTHLY_INTERVAL, DAY_OF_MONTH, NON_BUSINESS_DAYS, START_OFFSET, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SEARCH_RECURRING_MONTHLY_SCHEDULEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal MONTHLY_INTERVAL As Integer, ByVal DAY_OF_MONTH As Integer, ByVal NON_BUSINESS_DAYS As Integer, ByVal START_OFFSET As Integer, ByVal userState As Object)
            If (Me.SEARCH_RECURRING_MONTHLY_SCHEDULEOperationCompleted Is Nothing) Then
                ' Built once for monthly searches and not shared with the monthly creation.
                Me.SEARCH_RECURRING_MONTHLY_SCHEDULEOperationCompleted = AddressOf Me.OnSEARCH_RECURRING_MONTHLY_SCHEDULEOperationCompleted
            End If
            ' Same six values as the blocking call.
            Me.InvokeAsync("SEARCH_RECURRING_MONTHLY_SCHEDULE", New Object() {M_ID, M_KEY, MONTHLY_INTERVAL, DAY_OF_MONTH, NON_BUSINESS_DAYS, START_OFFSET}, Me.SEARCH_RECURRING_MONTHLY_SCHEDULEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives completions of SEARCH_RECURRING_MONTHLY_SCHEDULEAsync only.
        ''' </summary>
        Private Sub OnSEARCH_RECURRING_MONTHLY_SCHEDULEOperationCompleted(ByVal arg As Object)
            If (Not (Me.SEARCH_RECURRING_MONTHLY_SCHEDULECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A cancelled search still raises this event, with Cancelled set to True.
                RaiseEvent SEARCH_RECURRING_MONTHLY_SCHEDULECompleted(Me, New SEARCH_RECURRING_MONTHLY_SCHEDULECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_DAILY_SCHEDULE", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_DAILY_SCHEDULE(ByVal M_ID As String, ByVal M_KEY As String, ByVal SCHEDULE_DESCRIPTION As String, ByVal DAILY_INTERVAL As Integer, ByVal START_DATE As String, ByVal NON_BUSINESS_DAYS As Integer) As System.Data.DataSet
            ' START_DATE is a String placed between DAILY_INTERVAL and NON_BUSINESS_DAYS. It goes
            ' out exactly as given, because no date formatting or validation happens on this side.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_DAILY_SCHEDULE", New Object() {M_ID, M_KEY, SCHEDULE_DESCRIPTION, DAILY_INTERVAL, START_DATE, NON_BUSINESS_DAYS})
            ' In this array, START_DATE is index 4 and NON_BUSINESS_DAYS is index 5, the last of
            ' six.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_DAILY_SCHEDULEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal SCHEDULE_DESCRIPTION As String, ByVal DAILY_INTERVAL As Integer, ByVal START_DATE As String, ByVal NON_BUSINESS_DAYS As Integer)
            ' Forwards the six values with Nothing as userState.
            Me.CREATE_RECURRING_DAILY_SCHEDULEAsync(M_ID, M_KEY, SCHEDULE_DESCRIPTION, DAILY_INTERVAL, START_DATE, NON_BUSINESS_DAYS, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_DAILY_SCHEDULEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal SCHEDULE_DESCRIPTION As String, ByVal DAILY_INTERVAL As Integer, ByVal START_DATE As String, ByVal NON_BUSINESS_DAYS As Integer, ByVal userState As Object)
            If (Me.CREATE_RECURRING_DAILY_SCHEDULEOperationCompleted Is Nothing) Then
                ' Assigned on the first async daily schedule creation, then reused.
                Me.CREATE_RECURRING_DAILY_SCHEDULEOperationCompleted = AddressOf Me.OnCREATE_RECURRING_DAILY_SCHEDULEOperationCompleted
            End If
            ' Same six values as the blocking call, with START_DATE still fifth.
            Me.InvokeAsync("CREATE_RECURRING_DAILY_SCHEDULE", New Object() {M_ID, M_KEY, SCHEDULE_DESCRIPTION, DAILY_INTERVAL, START_DATE, NON_BUSINESS_DAYS}, Me.CREATE_RECURRING_DAILY_SCHEDULEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of CREATE_RECURRING_DAILY_SCHEDULEAsync only.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_DAILY_SCHEDULEOperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_DAILY_SCHEDULECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event arguments carry no copy of START_DATE or the other values sent. Any
                ' check against what was requested needs userState.
                RaiseEvent CREATE_RECURRING_DAILY_SCHEDULECompleted(Me, New CREATE_RECURRING_DAILY_SCHEDULECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/SEARCH_RECURRIN"& _ 
            "G_DAILY_SCHEDULE", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SEARCH_RECURRING_DAILY_SCHEDULE(ByVal M_ID As String, ByVal M_KEY As String, ByVal DAILY_INTERVAL As Integer, ByVal NON_BUSINESS_DAYS As Integer) As System.Data.DataSet
            ' Takes DAILY_INTERVAL and NON_BUSINESS_DAYS only, with no description or start date,
            ' unlike the daily create call.
            Dim results() As Object = Me.Invoke("SEARCH_RECURRING_DAILY_SCHEDULE", New Object() {M_ID, M_KEY, DAILY_INTERVAL, NON_BUSINESS_DAYS})
            ' The four values are M_ID, M_KEY, DAILY_INTERVAL and NON_BUSINESS_DAYS, at indexes 0
            ' to 3. Both Integers are always present in the request.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SEARCH_RECURRING_DAILY_SCHEDULEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal DAILY_INTERVAL As Integer, ByVal NON_BUSINESS_DAYS As Integer)
            ' Forwards both Integers with Nothing as userState.
            Me.SEARCH_RECURRING_DAILY_SCHEDULEAsync(M_ID, M_KEY, DAILY_INTERVAL, NON_BUSINESS_DAYS, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SEARCH_RECURRING_DAILY_SCHEDULEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal DAILY_INTERVAL As Integer, ByVal NON_BUSINESS_DAYS As Integer, ByVal userState As Object)
            If (Me.SEARCH_RECURRING_DAILY_SCHEDULEOperationCompleted Is Nothing) Then
                ' Built once for daily searches and not shared with the daily creation.
                Me.SEARCH_RECURRING_DAILY_SCHEDULEOperationCompleted = AddressOf Me.OnSEARCH_RECURRING_DAILY_SCHEDULEOperationCompleted
            End If
            ' Same four values as the blocking call.
            Me.InvokeAsync("SEARCH_RECURRING_DAILY_SCHEDULE", New Object() {M_ID, M_KEY, DAILY_INTERVAL, NON_BUSINESS_DAYS}, Me.SEARCH_RECURRING_DAILY_SCHEDULEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives completions of SEARCH_RECURRING_DAILY_SCHEDULEAsync only.
        ''' </summary>
        Private Sub OnSEARCH_RECURRING_DAILY_SCHEDULEOperationCompleted(ByVal arg As Object)
            If (Not (Me.SEARCH_RECURRING_DAILY_SCHEDULECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised even when the search failed, so a handler should look at Error before it
                ' reads the tables.
                RaiseEvent SEARCH_RECURRING_DAILY_SCHEDULECompleted(Me, New SEARCH_RECURRING_DAILY_SCHEDULECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_CUSTOMER_DETAIL", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_CUSTOMER_DETAIL(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As String) As System.Data.DataSet
            ' CUSTOMER_ID is a String here, while the other calls declare it as an Integer. The
            ' caller formats the number, and the text is sent unchanged.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_CUSTOMER_DETAIL", New Object() {M_ID, M_KEY, CUSTOMER_ID})
            ' For example, a caller holding the Integer 42 must pass "42". Under Option Strict Off
            ' a number passed in converts implicitly to its String form, but that conversion uses
            ' the current culture, not the invariant one.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_CUSTOMER_DETAILAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As String)
            ' Forwards CUSTOMER_ID as a String, with Nothing as userState.
            Me.VIEW_RECURRING_CUSTOMER_DETAILAsync(M_ID, M_KEY, CUSTOMER_ID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_CUSTOMER_DETAILAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As String, ByVal userState As Object)
            If (Me.VIEW_RECURRING_CUSTOMER_DETAILOperationCompleted Is Nothing) Then
                ' Assigned on the first async customer detail request and reused by every later
                ' one.
                Me.VIEW_RECURRING_CUSTOMER_DETAILOperationCompleted = AddressOf Me.OnVIEW_RECURRING_CUSTOMER_DETAILOperationCompleted
            End If
            ' Same three values as the blocking call; CUSTOMER_ID stays a String on this path too.
            Me.InvokeAsync("VIEW_RECURRING_CUSTOMER_DETAIL", New Object() {M_ID, M_KEY, CUSTOMER_ID}, Me.VIEW_RECURRING_CUSTOMER_DETAILOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of VIEW_RECURRING_CUSTOMER_DETAILAsync only.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_CUSTOMER_DETAILOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_CUSTOMER_DETAILCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Sender is this client instance, and UserState is the object the caller passed.
                ' Neither carries the CUSTOMER_ID that was requested.
                RaiseEvent VIEW_RECURRING_CUSTOMER_DETAILCompleted(Me, New VIEW_RECURRING_CUSTOMER_DETAILCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_PAYER_DETAIL", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_PAYER_DETAIL(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer) As System.Data.DataSet
            ' Needs both CUSTOMER_ID and PAYER_ID, in that order. Both are Integers and always
            ' sent.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_PAYER_DETAIL", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID})
            ' In this array, CUSTOMER_ID is index 2 and PAYER_ID is index 3. Swapping the two
            ' Integers at a call site still compiles and sends each under the other's name.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_PAYER_DETAILAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer)
            ' Forwards both identifiers with Nothing as userState.
            Me.VIEW_RECURRING_PAYER_DETAILAsync(M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_PAYER_DETAILAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal userState As Object)
            If (Me.VIEW_RECURRING_PAYER_DETAILOperationCompleted Is Nothing) Then
                ' Built once for payer detail requests on this instance.
                Me.VIEW_RECURRING_PAYER_DETAILOperationCompleted = AddressOf Me.OnVIEW_RECURRING_PAYER_DETAILOperationCompleted
            End If
            ' Same four values as the blocking call.
            Me.InvokeAsync("VIEW_RECURRING_PAYER_DETAIL", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID}, Me.VIEW_RECURRING_PAYER_DETAILOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of VIEW_RECURRING_PAYER_DETAILAsync only.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_PAYER_DETAILOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_PAYER_DETAILCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' When the request was cancelled, Cancelled is True and the Results passed along
                ' should not be read.
                RaiseEvent VIEW_RECURRING_PAYER_DETAILCompleted(Me, New VIEW_RECURRING_PAYER_DETAILCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_TRANSACTION_DETAIL", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_TRANSACTION_DETAIL(ByVal M_ID As String, ByVal M_KEY As String, ByVal RECURRING_ID As Integer) As System.Data.DataSet
            ' RECURRING_ID is the only key. No customer or payer is sent with it.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_TRANSACTION_DETAIL", New Object() {M_ID, M_KEY, RECURRING_ID})
            ' results(0) is the whole transaction detail reply, or Nothing when the reply holds no
            ' result element.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_TRANSACTION_DETAILAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal RECURRING_ID As Integer)
            ' Forwards RECURRING_ID with Nothing as userState.
            Me.VIEW_RECURRING_TRANSACTION_DETAILAsync(M_ID, M_KEY, RECURRING_ID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_TRANSACTION_DETAILAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal RECURRING_ID As Integer, ByVal userState As Object)
            If (Me.VIEW_RECURRING_TRANSACTION_DETAILOperationCompleted Is Nothing) Then
                ' Assigned on the first async transaction detail request, then reused.
                Me.VIEW_RECURRING_TRANSACTION_DETAILOperationCompleted = AddressOf Me.OnVIEW_RECURRING_TRANSACTION_DETAILOperationCompleted
            End If
            ' Same three values as the blocking call.
            Me.InvokeAsync("VIEW_RECURRING_TRANSACTION_DETAIL", New Object() {M_ID, M_KEY, RECURRING_ID}, Me.VIEW_RECURRING_TRANSACTION_DETAILOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of VIEW_RECURRING_TRANSACTION_DETAILAsync only.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_TRANSACTION_DETAILOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_TRANSACTION_DETAILCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event fires on the context captured when the call started, not necessarily
                ' on the thread that is running when the reply arrives.
                RaiseEvent VIEW_RECURRING_TRANSACTION_DETAILCompleted(Me, New VIEW_RECURRING_TRANSACTION_DETAILCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/UPDATE_RECURRI"& _ 
            "NG_TRANSACTION", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UPDATE_RECURRING_TRANSACTION(ByVal M_ID As String, ByVal M_KEY As String, ByVal RECURRING_ID As Integer, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal ACTIVE As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String) As System.Data.DataSet
            ' Sends 15 values. RECURRING_ID comes before the same fields the create call takes,
            ' and ACTIVE sits between SCHEDULE_ID and AMOUNT. Every field goes out on each update,
            ' so a field left at its default, such as 0 or Nothing, is sent as that value.
            Dim results() As Object = Me.Invoke("UPDATE_RECURRING_TRANSACTION", New Object() {M_ID, M_KEY, RECURRING_ID, CUSTOMER_ID, PAYER_ID, GROUP_ID, SCHEDULE_ID, ACTIVE, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS})
            ' For example, RECURRING_ID is index 2, ACTIVE is index 7 and AMOUNT is index 8 of the
            ' 15 entries. As in the create call, AMOUNT leaves in invariant form.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UPDATE_RECURRING_TRANSACTIONAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal RECURRING_ID As Integer, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal ACTIVE As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String)
            ' Forwards all 15 values with Nothing as userState. Several updates started this way
            ' can be pending at once.
            Me.UPDATE_RECURRING_TRANSACTIONAsync(M_ID, M_KEY, RECURRING_ID, CUSTOMER_ID, PAYER_ID, GROUP_ID, SCHEDULE_ID, ACTIVE, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UPDATE_RECURRING_TRANSACTIONAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal RECURRING_ID As Integer, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal ACTIVE As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String, ByVal userState As Object)
            If (Me.UPDATE_RECURRING_TRANSACTIONOperationCompleted Is Nothing) Then
                ' Built once for transaction updates and kept separate from the creation delegate.
                Me.UPDATE_RECURRING_TRANSACTIONOperationCompleted = AddressOf Me.OnUPDATE_RECURRING_TRANSACTIONOperationCompleted
            End If
            ' Same 15 values as the blocking call. AMOUNT is again serialized in invariant form.
            Me.InvokeAsync("UPDATE_RECURRING_TRANSACTION", New Object() {M_ID, M_KEY, RECURRING_ID, CUSTOMER_ID, PAYER_ID, GROUP_ID, SCHEDULE_ID, ACTIVE, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS}, Me.UPDATE_RECURRING_TRANSACTIONOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of UPDATE_RECURRING_TRANSACTIONAsync only.
        ''' </summary>
        Private Sub OnUPDATE_RECURRING_TRANSACTIONOperationCompleted(ByVal arg As Object)
            If (Not (Me.UPDATE_RECURRING_TRANSACTIONCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' An update that failed still raises this event, with Error set. Only the handler
                ' learns that the change did not take.
                RaiseEvent UPDATE_RECURRING_TRANSACTIONCompleted(Me, New UPDATE_RECURRING_TRANSACTIONCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/UPDATE_RECURRI"& _ 
            "NG_CUSTOMER", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UPDATE_RECURRING_CUSTOMER(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal CUSTOMER_TYPE As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal TELEPHONE As String, ByVal FAX As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal HOLD As Integer, ByVal HOLD_MESSAGE As String, ByVal REFERENCE As String) As System.Data.DataSet
            ' Same fields as CREATE_RECURRING_CUSTOMER, with CUSTOMER_ID inserted third, before
            ' CUSTOMER_TYPE. That makes 23 values, and all of them are sent each time.
            Dim results() As Object = Me.Invoke("UPDATE_RECURRING_CUSTOMER", New Object() {M_ID, M_KEY, CUSTOMER_ID, CUSTOMER_TYPE, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, TELEPHONE, FAX, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, HOLD, HOLD_MESSAGE, REFERENCE})
            ' Inserting CUSTOMER_ID shifts every later field by one place compared with the create
            ' call. REFERENCE, for example, is index 22 here but index 21 there.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UPDATE_RECURRING_CUSTOMERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal CUSTOMER_TYPE As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal TELEPHONE As String, ByVal FAX As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal HOLD As Integer, ByVal HOLD_MESSAGE As String, ByVal REFERENCE As String)
            ' Forwards the 23 values with Nothing as userState.
            Me.UPDATE_RECURRING_CUSTOMERAsync(M_ID, M_KEY, CUSTOMER_ID, CUSTOMER_TYPE, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, TELEPHONE, FAX, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, HOLD, HOLD_MESSAGE, REFERENCE, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UPDATE_RECURRING_CUSTOMERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal CUSTOMER_TYPE As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal TELEPHONE As String, ByVal FAX As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal HOLD As Integer, ByVal HOLD_MESSAGE As String, ByVal REFERENCE As String, ByVal userState As Object)
            If (Me.UPDATE_RECURRING_CUSTOMEROperationCompleted Is Nothing) Then
                ' Assigned on the first async customer update and reused for each later one.
                Me.UPDATE_RECURRING_CUSTOMEROperationCompleted = AddressOf Me.OnUPDATE_RECURRING_CUSTOMEROperationCompleted
            End If
            ' Same 23 values as the blocking call.
            Me.InvokeAsync("UPDATE_RECURRING_CUSTOMER", New Object() {M_ID, M_KEY, CUSTOMER_ID, CUSTOMER_TYPE, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, TELEPHONE, FAX, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, HOLD, HOLD_MESSAGE, REFERENCE}, Me.UPDATE_RECURRING_CUSTOMEROperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of UPDATE_RECURRING_CUSTOMERAsync only. Customer creations go to
        ''' their own handler.
        ''' </summary>
        Private Sub OnUPDATE_RECURRING_CUSTOMEROperationCompleted(ByVal arg As Object)
            If (Not (Me.UPDATE_RECURRING_CUSTOMERCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is the caller's object, returned unchanged. Passing the customer's
                ' identifier as userState lets the handler know which update finished.
                RaiseEvent UPDATE_RECURRING_CUSTOMERCompleted(Me, New UPDATE_RECURRING_CUSTOMERCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/PAYER_BANKCARD"& _ 
            "_SALE", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PAYER_BANKCARD_SALE(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String) As System.Data.DataSet
            ' Unlike AMOUNT elsewhere, T_AMT, T_SHIPPING and T_TAX are Strings, so the caller's
            ' formatting is sent as is. Example: 12.5 formatted under a culture with a decimal
            ' comma goes out as 12,5. T_ORDERNUM is passed unchanged.
            Dim results() As Object = Me.Invoke("PAYER_BANKCARD_SALE", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM})
            ' Nothing on this side checks that T_AMT, T_SHIPPING and T_TAX hold numbers. Text such
            ' as an empty amount goes out as it is, and only the service's reply shows the
            ' outcome.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PAYER_BANKCARD_SALEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String)
            ' Forwards the eight values with Nothing as userState. Sales started this way cannot
            ' be told apart in the handler.
            Me.PAYER_BANKCARD_SALEAsync(M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PAYER_BANKCARD_SALEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String, ByVal userState As Object)
            If (Me.PAYER_BANKCARD_SALEOperationCompleted Is Nothing) Then
                ' Built once for PAYER_BANKCARD_SALE and not shared with PAYER_BANKCARD_AUTHONLY.
                Me.PAYER_BANKCARD_SALEOperationCompleted = AddressOf Me.OnPAYER_BANKCARD_SALEOperationCompleted
            End If
            ' Same eight values as the blocking call. The amounts are already text, so no culture
            ' applies at serialization.
            Me.InvokeAsync("PAYER_BANKCARD_SALE", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM}, Me.PAYER_BANKCARD_SALEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of PAYER_BANKCARD_SALEAsync only.
        ''' </summary>
        Private Sub OnPAYER_BANKCARD_SALEOperationCompleted(ByVal arg As Object)
            If (Not (Me.PAYER_BANKCARD_SALECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' When a sale fails on the network, Error is set and the handler cannot learn from
                ' these arguments alone whether the service processed the request.
                RaiseEvent PAYER_BANKCARD_SALECompleted(Me, New PAYER_BANKCARD_SALECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/PAYER_BANKCARD"& _ 
            "_AUTHONLY", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PAYER_BANKCARD_AUTHONLY(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String) As System.Data.DataSet
            ' Takes the same eight values, in the same order, as PAYER_BANKCARD_SALE. Only the
            ' operation name differs.
            Dim results() As Object = Me.Invoke("PAYER_BANKCARD_AUTHONLY", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM})
            ' results(0) holds the PAYER_BANKCARD_AUTHONLY reply, or Nothing when the reply holds
            ' no result element. It is read exactly as in the sale call.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PAYER_BANKCARD_AUTHONLYAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String)
            ' Forwards the eight values with Nothing as userState.
            Me.PAYER_BANKCARD_AUTHONLYAsync(M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PAYER_BANKCARD_AUTHONLYAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String, ByVal userState As Object)
            If (Me.PAYER_BANKCARD_AUTHONLYOperationCompleted Is Nothing) Then
                ' Assigned on the first async PAYER_BANKCARD_AUTHONLY call, then reused.
                Me.PAYER_BANKCARD_AUTHONLYOperationCompleted = AddressOf Me.OnPAYER_BANKCARD_AUTHONLYOperationCompleted
            End If
            ' Same eight values as the blocking call.
            Me.InvokeAsync("PAYER_BANKCARD_AUTHONLY", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM}, Me.PAYER_BANKCARD_AUTHONLYOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of PAYER_BANKCARD_AUTHONLYAsync only.
        ''' </summary>
        Private Sub OnPAYER_BANKCARD_AUTHONLYOperationCompleted(ByVal arg As Object)
            If (Not (Me.PAYER_BANKCARD_AUTHONLYCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises PAYER_BANKCARD_AUTHONLYCompleted, never PAYER_BANKCARD_SALECompleted, so
                ' the same handler attached to both events still tells them apart by the event it
                ' came through.
                RaiseEvent PAYER_BANKCARD_AUTHONLYCompleted(Me, New PAYER_BANKCARD_AUTHONLYCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/PAYER_VIRTUAL"& _ 
            "CHECK_SALE", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PAYER_VIRTUALCHECK_SALE(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String) As System.Data.DataSet
            ' Same eight values and order as the bank card sale, with the amounts again sent as
            ' caller-formatted Strings.
            Dim results() As Object = Me.Invoke("PAYER_VIRTUALCHECK_SALE", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM})
            ' In this array, T_AMT is index 4 and T_ORDERNUM is index 7, the last of eight, the
            ' same positions as in the bank card sale.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PAYER_VIRTUALCHECK_SALEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String)
            ' Forwards the eight values with Nothing as userState.
            Me.PAYER_VIRTUALCHECK_SALEAsync(M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PAYER_VIRTUALCHECK_SALEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal CUSTOMER_ID As Integer, ByVal PAYER_ID As Integer, ByVal T_AMT As String, ByVal T_SHIPPING As String, ByVal T_TAX As String, ByVal T_ORDERNUM As String, ByVal userState As Object)
            If (Me.PAYER_VIRTUALCHECK_SALEOperationCompleted Is Nothing) Then
                ' Built once for PAYER_VIRTUALCHECK_SALE on this instance.
                Me.PAYER_VIRTUALCHECK_SALEOperationCompleted = AddressOf Me.OnPAYER_VIRTUALCHECK_SALEOperationCompleted
            End If
            ' Same eight values as the blocking call.
            Me.InvokeAsync("PAYER_VIRTUALCHECK_SALE", New Object() {M_ID, M_KEY, CUSTOMER_ID, PAYER_ID, T_AMT, T_SHIPPING, T_TAX, T_ORDERNUM}, Me.PAYER_VIRTUALCHECK_SALEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of PAYER_VIRTUALCHECK_SALEAsync only.
        ''' </summary>
        Private Sub OnPAYER_VIRTUALCHECK_SALEOperationCompleted(ByVal arg As Object)
            If (Not (Me.PAYER_VIRTUALCHECK_SALECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState pass through from the base arguments unchanged,
                ' and Results passes as the same array.
                RaiseEvent PAYER_VIRTUALCHECK_SALECompleted(Me, New PAYER_VIRTUALCHECK_SALECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/UPDATE_RECURRI"& _ 
            "NG_BANKCARD_PAYER", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UPDATE_RECURRING_BANKCARD_PAYER(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String) As System.Data.DataSet
            ' Identified by PAYER_ID alone, with no CUSTOMER_ID, unlike the create call. The
            ' remaining 17 fields follow the create call's order, and the card fields are last.
            Dim results() As Object = Me.Invoke("UPDATE_RECURRING_BANKCARD_PAYER", New Object() {M_ID, M_KEY, PAYER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR})
            ' PAYER_ID is index 2, where the create call has CUSTOMER_ID. Code that reuses an
            ' argument list from the create call would send a customer identifier as PAYER_ID
            ' without any compile error, since both are Integers.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UPDATE_RECURRING_BANKCARD_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String)
            ' Forwards the 20 values with Nothing as userState.
            Me.UPDATE_RECURRING_BANKCARD_PAYERAsync(M_ID, M_KEY, PAYER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UPDATE_RECURRING_BANKCARD_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String, ByVal userState As Object)
            If (Me.UPDATE_RECURRING_BANKCARD_PAYEROperationCompleted Is Nothing) Then
                ' Assigned on the first async bank card payer update and reused by every later
                ' one.
                Me.UPDATE_RECURRING_BANKCARD_PAYEROperationCompleted = AddressOf Me.OnUPDATE_RECURRING_BANKCARD_PAYEROperationCompleted
            End If
            ' Same 20 values as the blocking call.
            Me.InvokeAsync("UPDATE_RECURRING_BANKCARD_PAYER", New Object() {M_ID, M_KEY, PAYER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR}, Me.UPDATE_RECURRING_BANKCARD_PAYEROperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of UPDATE_RECURRING_BANKCARD_PAYERAsync only.
        ''' </summary>
        Private Sub OnUPDATE_RECURRING_BANKCARD_PAYEROperationCompleted(ByVal arg As Object)
            If (Not (Me.UPDATE_RECURRING_BANKCARD_PAYERCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A faulted update arrives with Error set. Handlers should treat the payer as
                ' unchanged unless Error is Nothing and Cancelled is False.
                RaiseEvent UPDATE_RECURRING_BANKCARD_PAYERCompleted(Me, New UPDATE_RECURRING_BANKCARD_PAYERCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/UPDATE_RECURRI"& _ 
            "NG_VIRTUALCHECK_PAYER", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UPDATE_RECURRING_VIRTUALCHECK_PAYER(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal ACCOUNT_TYPE As String, ByVal ROUTING_NUMBER As String, ByVal ACCOUNT_NUMBER As String) As System.Data.DataSet
            ' The bank fields are last here in the order ACCOUNT_TYPE, ROUTING_NUMBER,
            ' ACCOUNT_NUMBER. These element names differ from the RTE and ACCOUNT that the create
            ' call sends.
            Dim results() As Object = Me.Invoke("UPDATE_RECURRING_VIRTUALCHECK_PAYER", New Object() {M_ID, M_KEY, PAYER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, ACCOUNT_TYPE, ROUTING_NUMBER, ACCOUNT_NUMBER})
            ' In this array, ACCOUNT_TYPE is index 17, ROUTING_NUMBER index 18 and ACCOUNT_NUMBER
            ' index 19. The create call puts RTE at 17 and ACCOUNT_TYPE at 19.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UPDATE_RECURRING_VIRTUALCHECK_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal ACCOUNT_TYPE As String, ByVal ROUTING_NUMBER As String, ByVal ACCOUNT_NUMBER As String)
            ' Forwards the 20 values, bank fields in the update's order, with Nothing as
            ' userState.
            Me.UPDATE_RECURRING_VIRTUALCHECK_PAYERAsync(M_ID, M_KEY, PAYER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, ACCOUNT_TYPE, ROUTING_NUMBER, ACCOUNT_NUMBER, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UPDATE_RECURRING_VIRTUALCHECK_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal ACCOUNT_TYPE As String, ByVal ROUTING_NUMBER As String, ByVal ACCOUNT_NUMBER As String, ByVal userState As Object)
            If (Me.UPDATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted Is Nothing) Then
                ' Built once for virtual check payer updates on this instance.
                Me.UPDATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted = AddressOf Me.OnUPDATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted
            End If
            ' Same 20 values as the blocking call, with the bank fields in the update's order.
            Me.InvokeAsync("UPDATE_RECURRING_VIRTUALCHECK_PAYER", New Object() {M_ID, M_KEY, PAYER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, ACCOUNT_TYPE, ROUTING_NUMBER, ACCOUNT_NUMBER}, Me.UPDATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of UPDATE_RECURRING_VIRTUALCHECK_PAYERAsync only.
        ''' </summary>
        Private Sub OnUPDATE_RECURRING_VIRTUALCHECK_PAYEROperationCompleted(ByVal arg As Object)
            If (Not (Me.UPDATE_RECURRING_VIRTUALCHECK_PAYERCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler runs on the context captured at the start of the call. In a forms
                ' application, that is the thread that started it.
                RaiseEvent UPDATE_RECURRING_VIRTUALCHECK_PAYERCompleted(Me, New UPDATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/SET_RECURRING_"& _ 
            "START_DATE", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SET_RECURRING_START_DATE(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal STARTDATE As String) As System.Data.DataSet
            ' Keyed by PAYER_ID. STARTDATE is a String, sent without parsing; note that its
            ' element name has no underscore, unlike START_DATE elsewhere.
            Dim results() As Object = Me.Invoke("SET_RECURRING_START_DATE", New Object() {M_ID, M_KEY, PAYER_ID, STARTDATE})
            ' results(0) is the reply to the start date change, or Nothing when the reply holds no
            ' result element.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SET_RECURRING_START_DATEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal STARTDATE As String)
            ' Forwards PAYER_ID and STARTDATE with Nothing as userState.
            Me.SET_RECURRING_START_DATEAsync(M_ID, M_KEY, PAYER_ID, STARTDATE, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SET_RECURRING_START_DATEAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal STARTDATE As String, ByVal userState As Object)
            If (Me.SET_RECURRING_START_DATEOperationCompleted Is Nothing) Then
                ' Assigned on the first async start date change, then reused.
                Me.SET_RECURRING_START_DATEOperationCompleted = AddressOf Me.OnSET_RECURRING_START_DATEOperationCompleted
            End If
            ' Same four values as the blocking call.
            Me.InvokeAsync("SET_RECURRING_START_DATE", New Object() {M_ID, M_KEY, PAYER_ID, STARTDATE}, Me.SET_RECURRING_START_DATEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of SET_RECURRING_START_DATEAsync only.
        ''' </summary>
        Private Sub OnSET_RECURRING_START_DATEOperationCompleted(ByVal arg As Object)
            If (Not (Me.SET_RECURRING_START_DATECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is the only link back to the PAYER_ID and STARTDATE that were sent,
                ' because the arguments do not carry them.
                RaiseEvent SET_RECURRING_START_DATECompleted(Me, New SET_RECURRING_START_DATECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_BANKCARD_PROCESSED", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_BANKCARD_PROCESSED(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String) As System.Data.DataSet
            ' StartDate and EndDate are Strings, sent as given. Their mixed-case names are the
            ' element names on the wire, so renaming them, for example to START_DATE, changes what
            ' the service receives.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_BANKCARD_PROCESSED", New Object() {M_ID, M_KEY, StartDate, EndDate})
            ' Both dates are Strings, so no culture applies when they are serialized. A date
            ' formatted by the caller under one culture reaches the service in that exact text.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_BANKCARD_PROCESSEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String)
            ' Forwards the two dates with Nothing as userState.
            Me.VIEW_RECURRING_BANKCARD_PROCESSEDAsync(M_ID, M_KEY, StartDate, EndDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_BANKCARD_PROCESSEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String, ByVal userState As Object)
            If (Me.VIEW_RECURRING_BANKCARD_PROCESSEDOperationCompleted Is Nothing) Then
                ' Built once for VIEW_RECURRING_BANKCARD_PROCESSED on this instance.
                Me.VIEW_RECURRING_BANKCARD_PROCESSEDOperationCompleted = AddressOf Me.OnVIEW_RECURRING_BANKCARD_PROCESSEDOperationCompleted
            End If
            ' Same four values as the blocking call.
            Me.InvokeAsync("VIEW_RECURRING_BANKCARD_PROCESSED", New Object() {M_ID, M_KEY, StartDate, EndDate}, Me.VIEW_RECURRING_BANKCARD_PROCESSEDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of VIEW_RECURRING_BANKCARD_PROCESSEDAsync only.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_BANKCARD_PROCESSEDOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_BANKCARD_PROCESSEDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised for successful, failed and cancelled queries alike. Error and Cancelled
                ' tell these apart.
                RaiseEvent VIEW_RECURRING_BANKCARD_PROCESSEDCompleted(Me, New VIEW_RECURRING_BANKCARD_PROCESSEDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_BANKCARD_"& _ 
            "PROCESSED", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_BANKCARD_PROCESSED(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String, ByVal OrderNumber As String) As System.Data.DataSet
            ' Adds OrderNumber after the date range. All three are Strings, and their names must
            ' stay exactly as written to keep the element names.
            Dim results() As Object = Me.Invoke("VIEW_BANKCARD_PROCESSED", New Object() {M_ID, M_KEY, StartDate, EndDate, OrderNumber})
            ' In this array, OrderNumber is index 4, the last of five, after StartDate at 2 and
            ' EndDate at 3.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_BANKCARD_PROCESSEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String, ByVal OrderNumber As String)
            ' Forwards the dates and OrderNumber with Nothing as userState.
            Me.VIEW_BANKCARD_PROCESSEDAsync(M_ID, M_KEY, StartDate, EndDate, OrderNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_BANKCARD_PROCESSEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String, ByVal OrderNumber As String, ByVal userState As Object)
            If (Me.VIEW_BANKCARD_PROCESSEDOperationCompleted Is Nothing) Then
                ' Assigned on the first async VIEW_BANKCARD_PROCESSED query and reused.
                Me.VIEW_BANKCARD_PROCESSEDOperationCompleted = AddressOf Me.OnVIEW_BANKCARD_PROCESSEDOperationCompleted
            End If
            ' Same five values as the blocking call.
            Me.InvokeAsync("VIEW_BANKCARD_PROCESSED", New Object() {M_ID, M_KEY, StartDate, EndDate, OrderNumber}, Me.VIEW_BANKCARD_PROCESSEDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of VIEW_BANKCARD_PROCESSEDAsync only. The recurring variant has its
        ''' own handler above.
        ''' </summary>
        Private Sub OnVIEW_BANKCARD_PROCESSEDOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_BANKCARD_PROCESSEDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Sender is this client instance, so a handler shared by several clients can tell
                ' which one answered.
                RaiseEvent VIEW_BANKCARD_PROCESSEDCompleted(Me, New VIEW_BANKCARD_PROCESSEDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_RECURRIN"& _ 
            "G_VIRTUALCHECK_PROCESSED", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_RECURRING_VIRTUALCHECK_PROCESSED(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String) As System.Data.DataSet
            ' Same two dates as the bank card version, in the same order. Only the operation name
            ' differs.
            Dim results() As Object = Me.Invoke("VIEW_RECURRING_VIRTUALCHECK_PROCESSED", New Object() {M_ID, M_KEY, StartDate, EndDate})
            ' results(0) is the virtual check query's reply, read exactly as in the bank card
            ' version.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_VIRTUALCHECK_PROCESSEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String)
            ' Forwards the two dates with Nothing as userState.
            Me.VIEW_RECURRING_VIRTUALCHECK_PROCESSEDAsync(M_ID, M_KEY, StartDate, EndDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_RECURRING_VIRTUALCHECK_PROCESSEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String, ByVal userState As Object)
            If (Me.VIEW_RECURRING_VIRTUALCHECK_PROCESSEDOperationCompleted Is Nothing) Then
                ' Built once for VIEW_RECURRING_VIRTUALCHECK_PROCESSED on this instance.
                Me.VIEW_RECURRING_VIRTUALCHECK_PROCESSEDOperationCompleted = AddressOf Me.OnVIEW_RECURRING_VIRTUALCHECK_PROCESSEDOperationCompleted
            End If
            ' Same four values as the blocking call.
            Me.InvokeAsync("VIEW_RECURRING_VIRTUALCHECK_PROCESSED", New Object() {M_ID, M_KEY, StartDate, EndDate}, Me.VIEW_RECURRING_VIRTUALCHECK_PROCESSEDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of VIEW_RECURRING_VIRTUALCHECK_PROCESSEDAsync only.
        ''' </summary>
        Private Sub OnVIEW_RECURRING_VIRTUALCHECK_PROCESSEDOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' When no handler is attached, the test above skips this line, so neither the cast
                ' nor the arguments object is created.
                RaiseEvent VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompleted(Me, New VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/VIEW_VIRTUALC"& _ 
            "HECK_PROCESSED", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VIEW_VIRTUALCHECK_PROCESSED(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String, ByVal OrderNumber As String) As System.Data.DataSet
            ' Same five values and order as VIEW_BANKCARD_PROCESSED, with OrderNumber last.
            Dim results() As Object = Me.Invoke("VIEW_VIRTUALCHECK_PROCESSED", New Object() {M_ID, M_KEY, StartDate, EndDate, OrderNumber})
            ' The SOAPAction for this call is the namespace followed by
            ' /VIEW_VIRTUALCHECK_PROCESSED, which the attribute above assembles from two string
            ' pieces.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VIEW_VIRTUALCHECK_PROCESSEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String, ByVal OrderNumber As String)
            ' Forwards the dates and OrderNumber with Nothing as userState.
            Me.VIEW_VIRTUALCHECK_PROCESSEDAsync(M_ID, M_KEY, StartDate, EndDate, OrderNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VIEW_VIRTUALCHECK_PROCESSEDAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal StartDate As String, ByVal EndDate As String, ByVal OrderNumber As String, ByVal userState As Object)
            If (Me.VIEW_VIRTUALCHECK_PROCESSEDOperationCompleted Is Nothing) Then
                ' Assigned on the first async VIEW_VIRTUALCHECK_PROCESSED query, then reused.
                Me.VIEW_VIRTUALCHECK_PROCESSEDOperationCompleted = AddressOf Me.OnVIEW_VIRTUALCHECK_PROCESSEDOperationCompleted
            End If
            ' Same five values as the blocking call.
            Me.InvokeAsync("VIEW_VIRTUALCHECK_PROCESSED", New Object() {M_ID, M_KEY, StartDate, EndDate, OrderNumber}, Me.VIEW_VIRTUALCHECK_PROCESSEDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of VIEW_VIRTUALCHECK_PROCESSEDAsync only.
        ''' </summary>
        Private Sub OnVIEW_VIRTUALCHECK_PROCESSEDOperationCompleted(ByVal arg As Object)
            If (Not (Me.VIEW_VIRTUALCHECK_PROCESSEDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is True only if CancelAsync was given this query's userState while it
                ' was pending. A query started with Nothing as userState cannot be singled out
                ' that way.
                RaiseEvent VIEW_VIRTUALCHECK_PROCESSEDCompleted(Me, New VIEW_VIRTUALCHECK_PROCESSEDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_BANKCARD_PAYER_AND_TRANSACTION", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTION(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal START_DATE As String) As System.Data.DataSet
            ' Sends 29 values in one call. ACTIVE comes third, before CUSTOMER_ID, and the payer
            ' fields precede the schedule fields. There are no ORIGINATOR values, and START_DATE
            ' is last. AMOUNT is a Double in invariant form.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTION", New Object() {M_ID, M_KEY, ACTIVE, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, START_DATE})
            ' For example, CARDNUMBER is index 18, AMOUNT index 23 and START_DATE index 28 of the
            ' 29 entries. One fault from the service fails the whole request, since it is a single
            ' call.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal START_DATE As String)
            ' Forwards all 29 values with Nothing as userState, for 30 arguments in all.
            Me.CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONAsync(M_ID, M_KEY, ACTIVE, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, START_DATE, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal CARDNUMBER As String, ByVal CARD_EXP_MONTH As String, ByVal CARD_EXP_YEAR As String, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal START_DATE As String, ByVal userState As Object)
            If (Me.CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONOperationCompleted Is Nothing) Then
                ' Built once for combined bank card creations on this instance.
                Me.CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONOperationCompleted = AddressOf Me.OnCREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONOperationCompleted
            End If
            ' Same 29 values as the blocking call. A change to either array must be made in both.
            Me.InvokeAsync("CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTION", New Object() {M_ID, M_KEY, ACTIVE, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, CARDNUMBER, CARD_EXP_MONTH, CARD_EXP_YEAR, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, START_DATE}, Me.CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONAsync only. The
        ''' separate payer and transaction creations have their own handlers.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONOperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A single event reports the whole combined call. There is no separate
                ' notification for the payer part and the transaction part.
                RaiseEvent CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompleted(Me, New CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/CREATE_RECURRI"& _ 
            "NG_VIRTUALCHECK_PAYER_AND_TRANSACTION", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTION(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal RTE As String, ByVal ACCOUNT As String, ByVal ACCOUNT_TYPE As String, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String, ByVal START_DATE As String) As System.Data.DataSet
            ' Sends 31 values. The layout is the bank card version's, but with RTE, ACCOUNT,
            ' ACCOUNT_TYPE in place of the card fields, and with ORIGINATOR_ID and
            ' ORIGINATOR_TRAN_CLASS just before START_DATE.
            Dim results() As Object = Me.Invoke("CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTION", New Object() {M_ID, M_KEY, ACTIVE, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, RTE, ACCOUNT, ACCOUNT_TYPE, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS, START_DATE})
            ' For example, RTE is index 18, ORIGINATOR_ID index 28 and START_DATE index 30 of the
            ' 31 entries. AMOUNT at index 23 is a Double written in invariant form.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal RTE As String, ByVal ACCOUNT As String, ByVal ACCOUNT_TYPE As String, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String, ByVal START_DATE As String)
            ' Forwards all 31 values with Nothing as userState, for 32 arguments in all.
            Me.CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONAsync(M_ID, M_KEY, ACTIVE, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, RTE, ACCOUNT, ACCOUNT_TYPE, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS, START_DATE, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal ACTIVE As Integer, ByVal CUSTOMER_ID As Integer, ByVal FIRST_NAME As String, ByVal LAST_NAME As String, ByVal ADDRESS As String, ByVal CITY As String, ByVal STATE As String, ByVal ZIP As String, ByVal COUNTRY As String, ByVal EMAIL_ADDRESS As String, ByVal SHIPPING_RECIPIENT As String, ByVal SHIPPING_ADDRESS As String, ByVal SHIPPING_CITY As String, ByVal SHIPPING_STATE As String, ByVal SHIPPING_ZIP As String, ByVal SHIPPING_COUNTRY As String, ByVal RTE As String, ByVal ACCOUNT As String, ByVal ACCOUNT_TYPE As String, ByVal GROUP_ID As Integer, ByVal SCHEDULE_ID As Integer, ByVal AMOUNT As Double, ByVal T_CODE As String, ByVal TIMES_TO_PROCESS As Integer, ByVal INDEFINITE As Integer, ByVal REFERENCE As String, ByVal ORIGINATOR_ID As String, ByVal ORIGINATOR_TRAN_CLASS As String, ByVal START_DATE As String, ByVal userState As Object)
            If (Me.CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONOperationCompleted Is Nothing) Then
                ' Assigned on the first async combined virtual check creation and reused
                ' afterwards.
                Me.CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONOperationCompleted = AddressOf Me.OnCREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONOperationCompleted
            End If
            ' Same 31 values as the blocking call.
            Me.InvokeAsync("CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTION", New Object() {M_ID, M_KEY, ACTIVE, CUSTOMER_ID, FIRST_NAME, LAST_NAME, ADDRESS, CITY, STATE, ZIP, COUNTRY, EMAIL_ADDRESS, SHIPPING_RECIPIENT, SHIPPING_ADDRESS, SHIPPING_CITY, SHIPPING_STATE, SHIPPING_ZIP, SHIPPING_COUNTRY, RTE, ACCOUNT, ACCOUNT_TYPE, GROUP_ID, SCHEDULE_ID, AMOUNT, T_CODE, TIMES_TO_PROCESS, INDEFINITE, REFERENCE, ORIGINATOR_ID, ORIGINATOR_TRAN_CLASS, START_DATE}, Me.CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONAsync only.
        ''' </summary>
        Private Sub OnCREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONOperationCompleted(ByVal arg As Object)
            If (Not (Me.CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with the bank card version, one event covers the whole combined request,
                ' whether it succeeded, failed or was cancelled.
                RaiseEvent CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompleted(Me, New CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.sagepayments.net/web_services/vterm_extensions/RECURRING/DELETE_VT_PAYE"& _ 
            "R", RequestNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", ResponseNamespace:="https://www.sagepayments.net/web_services/vterm_extensions/RECURRING", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DELETE_VT_PAYER(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer) As Boolean
            ' The only call that returns a Boolean rather than a DataSet. It is keyed by PAYER_ID
            ' alone.
            Dim results() As Object = Me.Invoke("DELETE_VT_PAYER", New Object() {M_ID, M_KEY, PAYER_ID})
            ' CType turns Nothing into False, so a response with no value reads the same as False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DELETE_VT_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer)
            ' Forwards PAYER_ID with Nothing as userState. If several payers are deleted this way,
            ' the handler gets each Boolean with no clue which payer it belongs to.
            Me.DELETE_VT_PAYERAsync(M_ID, M_KEY, PAYER_ID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DELETE_VT_PAYERAsync(ByVal M_ID As String, ByVal M_KEY As String, ByVal PAYER_ID As Integer, ByVal userState As Object)
            ' True only for the first async delete on this instance.
            If (Me.DELETE_VT_PAYEROperationCompleted Is Nothing) Then
                ' From here on, every async delete on this instance hands InvokeAsync this same
                ' delegate.
                Me.DELETE_VT_PAYEROperationCompleted = AddressOf Me.OnDELETE_VT_PAYEROperationCompleted
            End If
            ' Same three values as the blocking call.
            Me.InvokeAsync("DELETE_VT_PAYER", New Object() {M_ID, M_KEY, PAYER_ID}, Me.DELETE_VT_PAYEROperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completions of DELETE_VT_PAYERAsync only. Unlike the other handlers, the value
        ''' inside Results is a Boolean.
        ''' </summary>
        Private Sub OnDELETE_VT_PAYEROperationCompleted(ByVal arg As Object)
            ' With no handler attached, the Boolean result of the delete is discarded.
            If (Not (Me.DELETE_VT_PAYERCompletedEvent) Is Nothing) Then
                ' The same cast as in every handler. The Boolean result stays inside Results as an
                ' Object and is not unboxed here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failed or cancelled delete still raises this event. A handler has to check
                ' Error and Cancelled before it trusts the Boolean.
                RaiseEvent DELETE_VT_PAYERCompleted(Me, New DELETE_VT_PAYERCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call that was started with this same userState object. Its
            ' Completed event then reports Cancelled as True. Calls started through the overloads
            ' without userState carry Nothing and cannot be picked out one by one.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Called once from the constructor, and from the Url setter up to twice per assignment:
        ''' first for the stored URL, then, only when the short-circuit gets that far, for the new
        ''' one.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing URL returns False without being parsed.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' For example, a settings value of Nothing reaches here from the constructor and
                ' returns False. The constructor then takes its non-local branch and marks the
                ' credential choice as explicit.
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string. That exception
            ' passes out of the constructor and out of the Url setter, and the URL is left
            ' unchanged.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' When the URL names no port, Port is the scheme default: 80 for http and 443 for
            ' https. So an address written without a port never passes this test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' For example, a URL on localhost at port 8080 has Port 8080, which is at least
                ' 1024, and Host localhost, so this returns True. LOCALHOST in capitals also
                ' matches, because the comparison ignores case.
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
