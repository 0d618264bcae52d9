Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace sagepayments.recurring
    
    ''' <summary>
    ''' Each delegate is the completion signature for one gateway operation. The type of e is that
    ''' operation's own event-args class, so a handler reads only the result shape of the call it
    ''' was written for. The attribute marks these declarations as produced by the web services
    ''' tool, and updating the web reference rewrites this file, so signature changes made here by
    ''' hand are lost.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub SEARCH_RECURRING_DAILY_SCHEDULECompletedEventHandler(ByVal sender As Object, ByVal e As SEARCH_RECURRING_DAILY_SCHEDULECompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub SEARCH_RECURRING_MONTHLY_SCHEDULECompletedEventHandler(ByVal sender As Object, ByVal e As SEARCH_RECURRING_MONTHLY_SCHEDULECompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub SET_RECURRING_START_DATECompletedEventHandler(ByVal sender As Object, ByVal e As SET_RECURRING_START_DATECompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub UPDATE_RECURRING_BANKCARD_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As UPDATE_RECURRING_BANKCARD_PAYERCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub UPDATE_RECURRING_CUSTOMERCompletedEventHandler(ByVal sender As Object, ByVal e As UPDATE_RECURRING_CUSTOMERCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub UPDATE_RECURRING_TRANSACTIONCompletedEventHandler(ByVal sender As Object, ByVal e As UPDATE_RECURRING_TRANSACTIONCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub UPDATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventHandler(ByVal sender As Object, ByVal e As UPDATE_RECURRING_VIRTUALCHECK_PAYERCompletedEventArgs)
    
    ''' <summary>
    ''' This non-recurring bankcard view has its own handler and event-args type, separate from
    ''' VIEW_RECURRING_BANKCARD_PROCESSED. A handler attached to one of these events is not called
    ''' when the other operation completes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_BANKCARD_PROCESSEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_BANKCARD_PROCESSEDCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_BANKCARD_PROCESSEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_BANKCARD_PROCESSEDCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_CUSTOMER_DETAILCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_CUSTOMER_DETAILCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_CUSTOMER_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_CUSTOMER_LISTINGCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_GROUP_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_GROUP_LISTINGCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_PAYER_DETAILCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_PAYER_DETAILCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_PAYER_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_PAYER_LISTINGCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_SCHEDULE_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_SCHEDULE_LISTINGCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_TRANSACTION_DETAILCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_TRANSACTION_DETAILCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_TRANSACTION_LISTINGCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_TRANSACTION_LISTINGCompletedEventArgs)
    
    ''' <summary>
    ''' This DEPRECIATED listing keeps a separate handler and event-args type from
    ''' VIEW_RECURRING_TRANSACTION_LISTING. Code subscribed to one of these listings does not see
    ''' the other's completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_TRANSACTION_LISTING_DEPRECIATEDCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_RECURRING_VIRTUALCHECK_PROCESSEDCompletedEventArgs)
    
    ''' <summary>
    ''' As with the bankcard pair, this non-recurring check view is a distinct operation from
    ''' VIEW_RECURRING_VIRTUALCHECK_PROCESSED, with its own completion signature.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4016")>  _
    Public Delegate Sub VIEW_VIRTUALCHECK_PROCESSEDCompletedEventHandler(ByVal sender As Object, ByVal e As VIEW_VIRTUALCHECK_PROCESSEDCompletedEventArgs)
    
End Namespace
