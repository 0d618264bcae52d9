' Read-only lookups that mostly create a fresh AccountDataManager and pass the call straight to
' it. The two account-service listings first query AccountDBEntities for matching AccountServiceId
' values, then have the data manager load those ids as full objects and sort them. The name lookup
' parses a display name, queries Contacts directly, and returns the first match that has an
' AdminUsers row. No state is kept between calls, because each call builds its own manager and
' context.
Imports System.Web
Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Emails
Imports RenbeVio.Accounting.Data

Partial Public Class AccountController


#Region "Public Functions"


#Region "Retrieve Functions"

  Public Shared Function GetServices() As List(Of Objects.Service)
    Dim dtm As New AccountDataManager
    Return dtm.GetAllServices
  End Function

  Public Shared Function GetPaymentMethodsByAccount(accountId As Integer) As List(Of PaymentMethod)
    Dim dtm As New AccountDataManager
    Return dtm.GetPaymentMethodsByAccount(accountId)
  End Function

  Public Shared Function GetPaymentMethodById(paymentMethodId As Integer) As PaymentMethod
    Dim dtm As New AccountDataManager
    Return dtm.GetPaymentMethodById(paymentMethodId)
  End Function

  Public Shared Function GetAccountManagers(accountId As Integer) As List(Of AccountManager)
    Dim dtm As New AccountDataManager
    Return dtm.GetAccountManagersByAccountId(accountId)
  End Function

  ''' <summary>
  ''' Splits on single spaces. One part is a first name with an empty last name; two parts are first
  ''' and last name; otherwise the parts are first, middle and last, and any parts after the third
  ''' are ignored. Returns the first matching contact that has an admin user, or Nothing.
  ''' </summary>
  Public Shared Function GetAccountManagerByName(name As String) As Contact
    Dim dtm As New AccountDataManager
    Dim entity As AccountDBEntities
    ' Splitting on single spaces makes doubled spaces produce empty parts: "Ann  Lee" gives
    ' ["Ann", "", "Lee"], so the middle name is empty and the search uses first "Ann" and last
    ' "Lee". A Nothing name throws here.
    Dim accountMgrName = name.Split(" "c)
    Dim AccountMgrFirstName As String = String.Empty
    Dim AccountMgrMiddleName As String = String.Empty
    Dim AccountMgrLastName As String = String.Empty

    If accountMgrName.Count = 2 Then
      AccountMgrFirstName = accountMgrName(0)
      AccountMgrLastName = accountMgrName(1)
    ElseIf accountMgrName.Count > 2 Then
      AccountMgrFirstName = accountMgrName(0)
      AccountMgrMiddleName = accountMgrName(1)
      AccountMgrLastName = accountMgrName(2)
    Else
      ' Split always returns at least one element, so a one-part name such as "Ann" leaves the
      ' last name empty and matches only contacts whose LastName equals an empty string.
      AccountMgrFirstName = accountMgrName(0)
    End If

    Dim listContactIds As List(Of Integer)
    ' This context stays in use after the name queries because the admin check below queries it
    ' again.
    entity = New AccountDBEntities
    listContactIds = New List(Of Integer)

    If String.IsNullOrEmpty(AccountMgrMiddleName) Then
      Dim contactIds = From contacts In entity.Contacts
                        Where contacts.FirstName = AccountMgrFirstName AndAlso contacts.LastName = AccountMgrLastName Select contacts.ContactId
      If contactIds.Count > 0 Then
        listContactIds = contactIds.ToList

      End If

    ElseIf AccountMgrMiddleName.Length = 1 Then
      Dim contactIds = From contacts In entity.Contacts
                        Where contacts.FirstName = AccountMgrFirstName AndAlso contacts.MiddleName.StartsWith(AccountMgrMiddleName) AndAlso contacts.LastName = AccountMgrLastName Select contacts.ContactId
      If contactIds.Count > 0 Then
        listContactIds = contactIds.ToList

      End If

    Else
      Dim contactIds = From contacts In entity.Contacts
                        Where contacts.FirstName = AccountMgrFirstName AndAlso contacts.MiddleName = AccountMgrMiddleName AndAlso contacts.LastName = AccountMgrLastName Select contacts.ContactId
      If contactIds.Count > 0 Then
        listContactIds = contactIds.ToList

      End If

    End If


    ' Ids are checked in query order with one count query each, and the first contact with at
    ' least one admin user is loaded through the data manager.
    For Each contactId As Integer In listContactIds
      Dim admin As IQueryable(Of Guid)
      admin = (From admins In entity.AdminUsers
               Where admins.Contacts.ContactId = contactId Select admins.UserId())
      If admin.Count > 0 Then
        Return dtm.GetContactById(contactId)
      End If
    Next


    Return Nothing
  End Function

  Public Shared Function GetContactById(contactId As Integer) As Contact
    Dim dtm As New AccountDataManager
    Return dtm.GetContactById(contactId)
  End Function

  Public Shared Function GetAccountServicesByService(serviceId As Integer) As List(Of AccountService)
    Dim dtm As New AccountDataManager
    Dim accIds = New List(Of Integer)
    ' The enum value is converted to Integer so the query can compare it with AccountStatusId;
    ' services in any status other than cancelled are included.
    Dim cancelledStatus As Integer = ServiceStatus.Cancelled

    Using entities As New AccountDBEntities
      accIds = (From accSrvs In entities.AccountServices
               Where (accSrvs.Service.ServiceId = serviceId AndAlso (accSrvs.AccountServiceStatus.AccountStatusId <> cancelledStatus))
               Select accSrvs.AccountServiceId).ToList
    End Using

    ' The data manager turns the ids into full AccountService objects, and the list is then
    ' ordered with CompareAccounts.
    Dim accountServices = dtm.GetAccountServices(accIds)
    accountServices.Sort(AddressOf CompareAccounts)
    Return accountServices
  End Function

  Public Shared Function GetAccountServicesByStatus(status As ServiceStatus) As List(Of AccountService)
    Dim dtm As New AccountDataManager
    Dim accIds = New List(Of Integer)
    Using entities As New AccountDBEntities
      ' The status is converted to Integer before the query so it can be compared with
      ' AccountStatusId.
      Dim statusId As Integer = status
      accIds = (From accSrvs In entities.AccountServices
               Where accSrvs.AccountServiceStatus.AccountStatusId = statusId
               Select accSrvs.AccountServiceId).ToList
    End Using
    Dim accountServices = dtm.GetAccountServices(accIds)
    ' This list is sorted with CompareAccountsThenServices, not the comparer used in the by-service list.
    accountServices.Sort(AddressOf CompareAccountsThenServices)
    Return accountServices
  End Function

#End Region

#End Region

End Class
