Imports System.Net.Mail
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells billing staff that a new TowMagic contractor's user is billed on more than one account
    ''' service, so the contractor was not linked to any.
    ''' </summary>
    Public Class TowMagicMultipleServices
        Inherits MailMessage

        Public Sub New(ByVal contractor As Contractor, ByVal accountServiceIds As List(Of Integer?))
            NoticeText.ToBillingStaff(Me)
            Subject = "TowMagic contractor on several account services: user " & contractor.UserId
            Body = NoticeText.ContractorText(contractor) & vbCrLf & _
                "The user is billed on account services " & String.Join(", ", accountServiceIds) & _
                "; link the contractor to one of them."
        End Sub

    End Class
End Namespace
