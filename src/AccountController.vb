' Static helpers that read and update admin users, their contacts and company accounts through the
' AccountDBEntities context. Every method except GetUnassignedAccountManagers opens its own
' context in a Using block, so no state is shared between calls and returned entities outlive
' their context. GetUserNameById builds on GetUserById, and GetAdminUserContact hands the contact
' lookup to GetContactById. Lookups that find no row return Nothing, False or an empty string
' instead of raising errors.
Imports RenbeVio.Accounting.DataEntities
Imports RenbeVio.Accounting.Objects

Partial Public Class AccountController

#Region "Account Manager"

    ''' <summary>
    ''' Copies only Password and IsAccountManager onto the stored row with the same UserId; other
    ''' properties of adminUser are ignored. If no row matches, nothing is saved and no error is
    ''' raised.
    ''' </summary>
    Public Shared Sub UpdateAdminUser(adminUser As AdminUsers)

        Using dbEntities As New AccountDBEntities()

            Dim objUser = (From admins In dbEntities.AdminUsers
                Where admins.UserId = adminUser.UserId).ToList()

            If objUser.Count() > 0 Then

                Dim entity = objUser.First()
                entity.Password = adminUser.Password
                entity.IsAccountManager = adminUser.IsAccountManager

                dbEntities.SaveChanges()

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Returns display names of admin users flagged as account managers who are not linked to
    ''' accountId through AccountManagers.
    ''' </summary>
    Public Shared Function GetUnassignedAccountManagers(accountId As Integer) As List(Of String)

        Dim contactList As New List(Of Contacts)
        Dim unassignedNames As New List(Of String)

        Dim dbAccount As New AccountDBEntities()


        'Get All the Accountmanager
        Dim dbEntities As New AccountDBEntities
        ' A null IsAccountManager is treated as False, so only users explicitly set to True are
        ' candidates.
        Dim accountManagerContacts = (From admins In dbEntities.AdminUsers.Include("Contacts") _
                                      Where If(admins.IsAccountManager, False)
                                     Select admins).ToList()

        'Get the List of Assigned Accounts
        Dim assignedAccounts = (From am In dbAccount.AccountManagers
                                Where am.Accounts.AccountId = accountId
                                Select am.AdminUsers.UserId)

        ' When accountId is 0, or no manager is linked to the account, every account manager is
        ' returned unfiltered. Or does not short-circuit, so the count query runs even when
        ' accountId is 0.
        If accountId = 0 Or assignedAccounts.Count() = 0 Then
            contactList = (From user In accountManagerContacts
                        Select user.Contacts).ToList()
        Else
            'Filter out the list by Account Id
            For Each accountManager In accountManagerContacts
                ' assignedAccounts is a deferred query, so ToList runs it again against the
                ' database for each manager checked.
                If Not assignedAccounts.ToList().Contains(accountManager.UserId) Then
                    contactList.Add(accountManager.Contacts)
                End If
            Next
        End If

        'Prepare the result that need to be returned
        For Each managerContact In contactList
            ' The middle name is wrapped in spaces only when present. For example, "Ann", "B",
            ' "Cole" gives "Ann B Cole", and "Ann", no middle name, "Cole" gives "Ann Cole".
            unassignedNames.Add(managerContact.FirstName & If(Not String.IsNullOrEmpty(managerContact.MiddleName), " " & managerContact.MiddleName & " ", " ") & managerContact.LastName)
        Next

        Return unassignedNames

    End Function

    ''' <summary>
    ''' Only the linked ContactId is read here; the Contact object itself comes from GetContactById.
    ''' Returns Nothing when no admin matches.
    ''' </summary>
    Public Shared Function GetAdminUserContact(UserId As Guid) As Contact

        Using dbEntity As New AccountDBEntities()

            Dim adminId = (From admins In dbEntity.AdminUsers
                           Where admins.UserId = UserId
                           Select admins.Contacts.ContactId).ToList()

            If adminId.Count > 0 Then
                Return GetContactById(adminId.First())
            End If

            Return Nothing
        End Using

    End Function

    ''' <summary>
    ''' Contacts are not included in this query, unlike GetUserById, so the returned entity carries
    ''' only the admin row's own fields.
    ''' </summary>
    Public Shared Function GetAdminUser(userId As Guid) As AdminUsers

        Using dbEntities As New AccountDBEntities()

            Dim adminUser = (From admins In dbEntities.AdminUsers
                             Where admins.UserId = userId
                             Select admins).ToList()

            If adminUser.Count() > 0 Then
                Return adminUser.First()
            End If
        End Using

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns False both when no admin matches and when the stored flag is null.
    ''' </summary>
    Public Shared Function IsAdminAccountManager(UserId As Guid) As Boolean

        Using dbEntities = New AccountDBEntities()

            Dim adminUser = (From admins In dbEntities.AdminUsers
                             Where admins.UserId = UserId
                             Select admins.IsAccountManager).ToList()

            If adminUser.Count > 0 Then
                Dim isAccountManager = adminUser.First()
                If isAccountManager.HasValue Then
                    Return isAccountManager.Value
                End If
            End If

            Return False
        End Using
    End Function

    ''' <summary>
    ''' Returns True when the login name is free to use, and False when it is blank or already
    ''' taken.
    ''' </summary>
    Public Shared Function CheckAdminLoginName(username As String) As Boolean

        ' Trim is used only for the blank check; the lookup below compares the untrimmed username.
        If (String.IsNullOrEmpty(username.Trim) = True) Then
            Return False
        End If

        Using dbEntities = New AccountDBEntities()
            Dim loginName = (From admins In dbEntities.AdminUsers
                             Where admins.Login = username
                             Select admins.UserId).ToList()

            If loginName.Count > 0 Then
                Return False
            End If

            Return True
        End Using

    End Function

#End Region

#Region " GetUserNameById "

    ''' <summary>
    '''     Get the company name of an account
    ''' </summary>
    ''' <param name="accountId">Account's Id</param>
    ''' <returns>Company name if found, otherwise empty</returns>
    Public Shared Function GetCompanyNameByAccountId(accountId As Integer) As String

        Using dbEntities As New AccountDBEntities()

            Dim companyName = (From accountRow In dbEntities.Accounts
                               Where accountRow.AccountId = accountId
                               Select name = accountRow.CompanyName).ToList()

            If companyName.Count > 0 Then
                Return companyName.First()
            End If

            Return String.Empty
        End Using

    End Function

    ''' <summary>
    '''     Get Admin User By UserId
    ''' </summary>
    ''' <param name="userId">Guid</param>
    ''' <returns>Admin User If found, other wise Nothing</returns>
    Public Shared Function GetUserById(userId As Guid) As AdminUsers

        Using dbEntities = New AccountDBEntities()

            ' Include loads Contacts in the same query, so callers such as GetUserNameById can
            ' read them after the context is disposed.
            Dim admin = (From users In dbEntities.AdminUsers.Include("Contacts")
                         Where users.UserId = userId
                         Select users).ToList()

            If admin.Count > 0 Then
                Return admin.First()
            End If

            Return Nothing
        End Using
    End Function

    Public Shared Function GetUserNameById(userId As Guid) As String

        Dim adminName As String = String.Empty
        Dim adminUser As AdminUsers = GetUserById(userId)

        If Not adminUser Is Nothing Then
            ' Joins first and last name with one space, so "Ann" and "Cole" give "Ann Cole".
            ' Unlike the account manager list, the middle name is left out.
            adminName = adminUser.Contacts.FirstName & " " & adminUser.Contacts.LastName
        End If

        Return adminName

    End Function

#End Region

End Class
