Imports System.Net.Mail
Imports System.Text
Imports RenbeVio.Accounting.Objects

Namespace Emails
    ''' <summary>
    ''' Tells billing staff that a new TowMagic contractor id and motor club are already held by
    ''' other users.
    ''' </summary>
    Public Class TowMagicContractorInUse
        Inherits MailMessage

        Public Sub New(ByVal contractor As Contractor, ByVal sameContractors As List(Of Contractor))
            NoticeText.ToBillingStaff(Me)
            Subject = "TowMagic contractor id in use: " & contractor.ContractorId
            Dim text As New StringBuilder()
            text.AppendLine("New: " & NoticeText.ContractorText(contractor))
            text.AppendLine("Already held by:")
            For Each sameContractor As Contractor In sameContractors
                text.AppendLine("  " & NoticeText.ContractorText(sameContractor))
            Next
            Body = text.ToString()
        End Sub

    End Class
End Namespace
