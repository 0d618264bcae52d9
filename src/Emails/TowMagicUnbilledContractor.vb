Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells billing staff that a new TowMagic contractor belongs to a user with no account service.
    ''' </summary>
    Public Class TowMagicUnbilledContractor
        Inherits MailMessage

        Public Sub New(ByVal contractor As Contractor)
            NoticeText.ToBillingStaff(Me)
            Subject = "TowMagic contractor not billed: user " & contractor.UserId
            Body = NoticeText.ContractorText(contractor) & vbCrLf & _
                "The user has no account service, so this contractor is not billed."
        End Sub

    End Class
End Namespace
