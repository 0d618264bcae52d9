Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells billing staff that a TowMagic per-call plan does not fit the calls made: a Pro plan
    ''' without TowMagic calls, or a plan that is not Pro with some.
    ''' </summary>
    Public Class TowMagicPerCallNotice
        Inherits MailMessage

        Public Sub New(ByVal accountService As AccountService, ByVal hasTowMagicCalls As Boolean)
            NoticeText.ToBillingStaff(Me)
            Subject = "TowMagic plan check: " & accountService.DisplayText & " for account " & accountService.AccountId
            If hasTowMagicCalls Then
                Body = NoticeText.AccountServiceText(accountService) & vbCrLf & _
                    "This plan is not a Pro plan but had TowMagic calls this billing period; it may need a Pro plan."
            Else
                Body = NoticeText.AccountServiceText(accountService) & vbCrLf & _
                    "This Pro plan had no TowMagic calls this billing period; it may not need a Pro plan."
            End If
        End Sub

    End Class
End Namespace
