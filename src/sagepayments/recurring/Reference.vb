' Defines the typed completion arguments and handler delegates through which asynchronous calls in
' the sagepayments.recurring namespace hand back their outcomes. Each args class adds a raw Object
' array of results to the base AsyncCompletedEventArgs state (Error, Cancelled, UserState). Its
' Result property unpacks element 0 into the call's declared type: a DataSet for every operation
' except DELETE_VT_PAYER, which yields a Boolean. Each delegate pairs a sender with one of these
' args types, so a subscriber receives the args and reads Result from them. Result should be read
' only after checking that the operation finished without error or cancellation, because the
' getter rethrows in those cases.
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
    ''' Completion arguments for the VIEW_RECURRING_GROUP_LISTING call. DebuggerStepThrough makes
    ''' the debugger step over its members. The designer category "code" makes design-time tools
    ''' open the class as source rather than on a component design surface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_GROUP_LISTINGCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results from the finished call, kept exactly as handed to the constructor; Result
        ''' below reads only index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build the args. exception and cancelled go to
        ''' the base class, where they back Error and Cancelled and decide whether Result throws.
        ''' userState comes back unchanged as UserState, so a caller can match this completion to
        ''' the request it started.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor runs first, so Error, Cancelled and UserState are set before
            ' any handler can see this object.
            MyBase.New(exception, cancelled, userState)
            ' Arrays are reference types, so this stores the caller's array itself; later writes
            ' to that array show through Result.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Typed view of results(0), and the only member that exposes the call's return value.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Throws before touching results. A cancelled call raises
                ' InvalidOperationException, and a set Error raises TargetInvocationException with
                ' that error as the inner exception. Handlers that want to report failures should
                ' check Error and Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' Nothing at index 0 yields Nothing, and a value of another type throws
                ' InvalidCastException. A Nothing results array fails with NullReferenceException
                ' and an empty one with IndexOutOfRangeException. Example: results = {ds} returns
                ' ds, and results = {Nothing} returns Nothing.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_SCHEDULE_LISTING, with the same shape as the group listing args: one
    ''' stored results array, and a Result that rethrows any failure before casting index 0 to
    ''' DataSet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_SCHEDULE_LISTINGCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' Only index 0 matters here; any further elements in the array are ignored.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_TRANSACTION_LISTING. A DataSet may hold several tables, but these
    ''' args neither inspect nor reshape it: the caller gets exactly the object placed at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_TRANSACTION_LISTINGCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' No copy is made, so two handlers reading Result receive the same DataSet
                ' instance, and one handler's edits are visible to the next.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATED, laid out identically to the
    ''' unsuffixed listing args. The two are distinct types, so a handler for one cannot be attached
    ''' where the other is expected.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Cancellation applies here too: a cancelled call makes this getter throw even if
                ' index 0 holds a DataSet.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_CUSTOMER_LISTING. Because the base class exposes UserState, several
    ''' listings started with different state objects can share one handler and still tell their
    ''' completions apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_CUSTOMER_LISTINGCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The results are kept as Object, so nothing about their type is checked until Result
            ' casts index 0.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_PAYER_LISTING. Result returns the DataSet at index 0, or Nothing
    ''' when that element is Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_PAYER_LISTINGCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' cancelled = True with exception = Nothing still makes Result throw, because the base
        ''' class records the cancellation on its own.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_GROUP. Although this is a create call, its result still arrives as
    ''' a DataSet and is read the same way as the listing results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_GROUPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' This cast is the only type check; the field itself accepts any Object array.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_CUSTOMER, with the same constructor contract: results first, then
    ''' the exception, the cancelled flag and the caller's state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_CUSTOMERCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Passing a non-Nothing exception marks the call as failed; Result then throws instead of
        ''' returning index 0.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_BANKCARD_PAYER. A failure recorded in Error surfaces from the
    ''' getter as a TargetInvocationException, not as a Nothing result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_BANKCARD_PAYERCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' Example: results = {dsPayer}, exception = Nothing and cancelled = False return
                ' dsPayer unchanged.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_VIRTUALCHECK_PAYER, parallel to the bankcard payer args and
    ''' returning the same DataSet result type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The results array may have more than one element; only the first is used.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for GET_RECURRING_EXPIRATION_REPORT. The report is the DataSet returned from index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GET_RECURRING_EXPIRATION_REPORTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' A handler that catches the exception thrown here can find the original failure
                ' in its InnerException when Error was set.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_TRANSACTION. Error, Cancelled and UserState can be read without
    ''' triggering the check; only Result enforces it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_TRANSACTIONCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_MONTHLY_SCHEDULE. It pairs with the
    ''' SEARCH_RECURRING_MONTHLY_SCHEDULE args, and both return a DataSet through the same getter
    ''' pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_MONTHLY_SCHEDULECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for SEARCH_RECURRING_MONTHLY_SCHEDULE. The args add no empty check: a search with no
    ''' matches comes back as whatever DataSet sits at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SEARCH_RECURRING_MONTHLY_SCHEDULECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_DAILY_SCHEDULE, the daily counterpart of the monthly schedule
    ''' args, with identical members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_DAILY_SCHEDULECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for SEARCH_RECURRING_DAILY_SCHEDULE. Handlers typed by the delegate with the same
    ''' prefix receive this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SEARCH_RECURRING_DAILY_SCHEDULECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_CUSTOMER_DETAIL. Detail and listing args are separate types even
    ''' though both return a DataSet, so each operation's handler stays strongly typed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_CUSTOMER_DETAILCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_PAYER_DETAIL. Result is read-only, so handlers cannot replace the
    ''' DataSet, though they can modify the instance they get.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_PAYER_DETAILCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_TRANSACTION_DETAIL, following the same sequence: the base state is
    ''' set in the constructor and checked on every Result read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_TRANSACTION_DETAILCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' The check repeats on each read, so a failed call throws every time Result is
                ' accessed, not just the first time.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for UPDATE_RECURRING_TRANSACTION. The update's outcome is returned as a DataSet rather
    ''' than a flag, unlike DELETE_VT_PAYER at the end of the group.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UPDATE_RECURRING_TRANSACTIONCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for UPDATE_RECURRING_CUSTOMER, with the same layout as the create customer args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UPDATE_RECURRING_CUSTOMERCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for PAYER_BANKCARD_SALE. The DataSet at index 0 is the only payload; apart from the
    ''' base class members, nothing else is exposed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PAYER_BANKCARD_SALECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for PAYER_BANKCARD_AUTHONLY, shaped like the sale args; the two differ only by type
    ''' name and by the delegate that carries them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PAYER_BANKCARD_AUTHONLYCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for PAYER_VIRTUALCHECK_SALE. As with the bankcard sale, a cancelled call throws from
    ''' Result rather than returning Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PAYER_VIRTUALCHECK_SALECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for UPDATE_RECURRING_BANKCARD_PAYER. The constructor keeps the caller's array, and
    ''' Result casts its first element to DataSet after the failure check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UPDATE_RECURRING_BANKCARD_PAYERCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for UPDATE_RECURRING_VIRTUALCHECK_PAYER, the check-payer twin of the bankcard payer
    ''' update args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UPDATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for SET_RECURRING_START_DATE. Even this single-setting call reports back through a
    ''' DataSet at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SET_RECURRING_START_DATECompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_BANKCARD_PROCESSED, kept separate from the VIEW_BANKCARD_PROCESSED
    ''' args so each operation's handler gets its own type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_BANKCARD_PROCESSEDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                ' A DataSet stored at index 0 comes back as the same instance; the cast neither
                ' converts nor clones it.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_BANKCARD_PROCESSED. Its constructor, field and getter are the same as those of
    ''' the recurring variant above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_BANKCARD_PROCESSEDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_RECURRING_VIRTUALCHECK_PROCESSED, returning a DataSet once Error and Cancelled
    ''' show a clean finish.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for VIEW_VIRTUALCHECK_PROCESSED, the non-recurring counterpart of the previous class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VIEW_VIRTUALCHECK_PROCESSEDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTION. The combined operation still has a
    ''' single result, the DataSet at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTION, mirroring the bankcard
    ''' combined args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Args for DELETE_VT_PAYER, the only args type here whose Result is a Boolean instead of a
    ''' DataSet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DELETE_VT_PAYERCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A handler written against the other args must not assume a DataSet here.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Unboxes index 0 to Boolean. Under CType, Nothing at index 0 becomes False, so a
                ' missing value reads the same as a False reply. A string such as "True" is
                ' converted by Visual Basic rules rather than rejected.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    
    ''' <summary>
    ''' Handler signature for SEARCH_RECURRING_DAILY_SCHEDULE completion. sender is the object
    ''' raising the event and e carries the outcome; check e.Error and e.Cancelled before reading
    ''' e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub SEARCH_RECURRING_DAILY_SCHEDULECompletedEventHandler(ByVal sender As Object, ByVal e As SEARCH_RECURRING_DAILY_SCHEDULECompletedEventArgs)
    
    ''' <summary>
    ''' Handler for SEARCH_RECURRING_MONTHLY_SCHEDULE completions; the typed e lets the handler read
    ''' a DataSet without casting.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub SEARCH_RECURRING_MONTHLY_SCHEDULECompletedEventHandler(ByVal sender As Object, ByVal e As SEARCH_RECURRING_MONTHLY_SCHEDULECompletedEventArgs)
    
    ''' <summary>
    ''' Handler for SET_RECURRING_START_DATE completions. e.UserState returns the state object
    ''' supplied when the call began.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub SET_RECURRING_START_DATECompletedEventHandler(ByVal sender As Object, ByVal e As SET_RECURRING_START_DATECompletedEventArgs)
    
    ''' <summary>
    ''' Handler for UPDATE_RECURRING_BANKCARD_PAYER completions. An exception thrown by e.Result
    ''' propagates out of the handler unless the handler catches it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub UPDATE_RECURRING_BANKCARD_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As UPDATE_RECURRING_BANKCARD_PAYERCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for UPDATE_RECURRING_CUSTOMER completions, typed so that only its matching args
    ''' class can be passed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub UPDATE_RECURRING_CUSTOMERCompletedEventHandler(ByVal sender As Object, ByVal e As UPDATE_RECURRING_CUSTOMERCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for UPDATE_RECURRING_TRANSACTION completions. Delegates are multicast, so several
    ''' handlers can be combined, and each receives the same e instance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub UPDATE_RECURRING_TRANSACTIONCompletedEventHandler(ByVal sender As Object, ByVal e As UPDATE_RECURRING_TRANSACTIONCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for UPDATE_RECURRING_VIRTUALCHECK_PAYER completions. sender is typed Object, so a
    ''' handler that needs the raising object must cast it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub UPDATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As UPDATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_BANKCARD_PROCESSED completions, distinct from the
    ''' VIEW_RECURRING_BANKCARD_PROCESSED handler that follows.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_BANKCARD_PROCESSEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_BANKCARD_PROCESSEDCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_BANKCARD_PROCESSED completions; the DataSet is reached through
    ''' e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_BANKCARD_PROCESSEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_BANKCARD_PROCESSEDCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_CUSTOMER_DETAIL completions. Any method with this parameter list
    ''' can be attached with AddressOf.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_CUSTOMER_DETAILCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_CUSTOMER_DETAILCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_CUSTOMER_LISTING completions. One handler can serve several calls
    ''' by branching on e.UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_CUSTOMER_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_CUSTOMER_LISTINGCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_GROUP_LISTING completions, matching the first args class in the
    ''' file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_GROUP_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_GROUP_LISTINGCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_PAYER_DETAIL completions; reading e.Result after a cancelled call
    ''' throws inside the handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_PAYER_DETAILCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_PAYER_DETAILCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_PAYER_LISTING completions; e.Result may be Nothing if the call
    ''' produced no DataSet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_PAYER_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_PAYER_LISTINGCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_SCHEDULE_LISTING completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_SCHEDULE_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_SCHEDULE_LISTINGCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_TRANSACTION_DETAIL completions; e.Error holds the failure when
    ''' one occurred.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_TRANSACTION_DETAILCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_TRANSACTION_DETAILCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_TRANSACTION_LISTING completions. Its args type differs from that
    ''' of the DEPRECIATED variant, so the two handlers are not interchangeable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_TRANSACTION_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_TRANSACTION_LISTINGCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATED completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_RECURRING_VIRTUALCHECK_PROCESSED completions, reading a DataSet from
    ''' e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for VIEW_VIRTUALCHECK_PROCESSED completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_VIRTUALCHECK_PROCESSEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_VIRTUALCHECK_PROCESSEDCompletedEventArgs)
    
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_GROUP completions; e.Cancelled tells a cancelled call apart
    ''' from one that failed with e.Error set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_GROUPCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_GROUPCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_DAILY_SCHEDULE completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_DAILY_SCHEDULECompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_DAILY_SCHEDULECompletedEventArgs)
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_MONTHLY_SCHEDULE completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_MONTHLY_SCHEDULECompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_MONTHLY_SCHEDULECompletedEventArgs)
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTION completions, carrying the
    ''' combined operation's DataSet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_TRANSACTION completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_TRANSACTIONCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_TRANSACTIONCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_VIRTUALCHECK_PAYER completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTION completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_CUSTOMER completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_CUSTOMERCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_CUSTOMERCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for GET_RECURRING_EXPIRATION_REPORT completions; the report DataSet is read from
    ''' e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub GET_RECURRING_EXPIRATION_REPORTCompletedEventHandler(ByVal sender As Object, ByVal e As GET_RECURRING_EXPIRATION_REPORTCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for CREATE_RECURRING_BANKCARD_PAYER completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_BANKCARD_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_BANKCARD_PAYERCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for DELETE_VT_PAYER completions. Unlike the others, its e.Result is a Boolean, and
    ''' it reads False when the stored value is Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub DELETE_VT_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As DELETE_VT_PAYERCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for PAYER_BANKCARD_AUTHONLY completions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub PAYER_BANKCARD_AUTHONLYCompletedEventHandler(ByVal sender As Object, ByVal e As PAYER_BANKCARD_AUTHONLYCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for PAYER_BANKCARD_SALE completions; check e.Error before trusting e.Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub PAYER_BANKCARD_SALECompletedEventHandler(ByVal sender As Object, ByVal e As PAYER_BANKCARD_SALECompletedEventArgs)
    
    ''' <summary>
    ''' Handler for PAYER_VIRTUALCHECK_SALE completions, the last of the handler types, with the
    ''' same sender and e pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub PAYER_VIRTUALCHECK_SALECompletedEventHandler(ByVal sender As Object, ByVal e As PAYER_VIRTUALCHECK_SALECompletedEventArgs)
    
End Namespace
