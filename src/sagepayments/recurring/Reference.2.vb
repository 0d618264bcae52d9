Namespace sagepayments.recurring
    
    ''' <summary>
    ''' Handler types for the completion events of the recurring payment service's async calls. Each
    ''' takes the event-args type named after the same operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_GROUPCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_GROUPCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_DAILY_SCHEDULECompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_DAILY_SCHEDULECompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_MONTHLY_SCHEDULECompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_MONTHLY_SCHEDULECompletedEventArgs)
    
    ''' <summary>
    ''' The virtual check and bank card paths each have a payer-only and a payer-plus-transaction
    ''' variant, with a separate handler type for each.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_VIRTUALCHECK_PAYER_AND_TRANSACTIONCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_TRANSACTIONCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_TRANSACTIONCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_BANKCARD_PAYER_AND_TRANSACTIONCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_CUSTOMERCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_CUSTOMERCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub GET_RECURRING_EXPIRATION_REPORTCompletedEventHandler(ByVal sender As Object, ByVal e As GET_RECURRING_EXPIRATION_REPORTCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub CREATE_RECURRING_BANKCARD_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As CREATE_RECURRING_BANKCARD_PAYERCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub DELETE_VT_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As DELETE_VT_PAYERCompletedEventArgs)
    
    ''' <summary>
    ''' The argument types differ per operation, so a handler written for one operation cannot
    ''' subscribe to another operation's event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub PAYER_BANKCARD_AUTHONLYCompletedEventHandler(ByVal sender As Object, ByVal e As PAYER_BANKCARD_AUTHONLYCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub PAYER_BANKCARD_SALECompletedEventHandler(ByVal sender As Object, ByVal e As PAYER_BANKCARD_SALECompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub PAYER_VIRTUALCHECK_SALECompletedEventHandler(ByVal sender As Object, ByVal e As PAYER_VIRTUALCHECK_SALECompletedEventArgs)
    
End Namespace
