Imports RenbeVio.Accounting.Objects
Imports RenbeVio.Accounting.Data
Imports RenbeVio.Accounting.DataEntities

Partial Public Class AccountController

#Region "Account - Retrieval"

    ''' <summary>
    ''' Retrieves a list AccountServices with discount > 0
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetDiscountedAccountServices() As List(Of AccountService)
        Dim dm As New AccountDataManager()
        Dim accountServiceIds As New List(Of Integer)
        'Fetch All AccountSeriveIds
        Using db As New AccountDBEntities()
            ' ToList loads the ids while the context is still open. The services themselves are
            ' then loaded by the data manager after this context is disposed.
            accountServiceIds = (From accSrvs In db.AccountServices
                                 Where accSrvs.Discount > 0
                                 Select accSrvs.AccountServiceId).ToList
        End Using
        Dim list As List(Of AccountService) = dm.GetAccountServices(accountServiceIds)
        list.Sort(AddressOf SortDiscountedAccountsByNameDescending)
        Return list
    End Function

    ''' <summary>
    ''' Retrieves the list of services with an expired discount date. 
    ''' </summary>
    ''' <returns>A list of AccountService objects.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetExpiredDiscountAccountServices() As List(Of AccountService)
        Dim dm As New AccountDataManager()
        Dim list As New List(Of AccountService)
        Using db As New AccountDBEntities()
            ' This query is deferred, so Count and ToList each run it against the database. Both
            ' must stay inside the Using block. A date equal to DateTime.Now already counts as
            ' expired.
            Dim acctSrvcIds = (From accSvc In db.AccountServices
                               Where accSvc.DiscountExpireDate.HasValue _
                               AndAlso accSvc.DiscountExpireDate.Value <= DateTime.Now).Select(Function(accSvc) accSvc.AccountServiceId)
            ' When nothing has expired, the empty list is returned and the data manager is never
            ' called.
            If acctSrvcIds.Count > 0 Then
                list = dm.GetAccountServices(acctSrvcIds.ToList)
            End If
        End Using
        Return list
    End Function

    ''' <summary>
    '''Get List of AccountServices having AccountManager UserId
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAccountServicesByAccountManager(ByVal userId As Guid) As List(Of AccountService)
        Dim dm As New AccountDataManager()
        Dim accountServiceIds As New List(Of Integer)
        Using db As New AccountDBEntities()
            ' The ids are loaded before the context closes. If no services match, an empty id list
            ' is still passed to the data manager.
            accountServiceIds = (From accSrvs In db.AccountServices
                                 Where accSrvs.Accounts.AccountManagers.Any(Function(a) a.AdminUsers.UserId = userId)
                                 Select accSrvs.AccountServiceId).ToList
        End Using
        Return dm.GetAccountServices(accountServiceIds)
    End Function

    ''' <summary>
    '''Get List of account having AccountManager UserId
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAccountsByAccountManager(ByVal userId As Guid) As List(Of Account)
        Dim accounts As New List(Of Account)
        Using db As New AccountDBEntities()
            Dim accountIds = From accountManagers In db.AccountManagers
                             Where accountManagers.AdminUsers.UserId = userId
                             Order By accountManagers.Accounts.CompanyName
                             Select accountManagers.Accounts.AccountId

            ' ToList finishes the query before the per-account lookups start. Accounts are added
            ' in company-name order, one for each matching manager row.
            For Each accountId As Integer In accountIds.ToList
                accounts.Add(GetAccountById(accountId))
            Next
        End Using

        Return accounts
    End Function
#End Region

#Region " Account Manager - Retrieval"

    ''' <summary>
    ''' Returns all account managers
    ''' </summary>
    ''' <returns>List(Of AccountManager)</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllAccountManagers() As List(Of AccountManager)
        Dim list As New List(Of AccountManager)
        Using db As New AccountDBEntities()
            Dim accountMgrContacts = From users In db.AdminUsers
                                     Where users.IsAccountManager
                                     Select users.UserId, users.Contacts.ContactId
            For Each accountMgrContact In accountMgrContacts.ToList
                Dim contact As Contact = AccountController.GetContactById(accountMgrContact.ContactId)
                Dim accountManager As New AccountManager(contact)
                ' UserId comes from the admin user row, not from the contact.
                accountManager.UserId = accountMgrContact.UserId
                list.Add(accountManager)
            Next
        End Using
        Return list
    End Function

#End Region

#Region " Partial - Duplicate State Search"

    ''' <summary>
    ''' Retrieves the Account Id of the account with the given logintoken, if any.
    ''' </summary>
    ''' <param name="loginToken">The logintoken created at registration.</param>
    ''' <returns>The Account Id if found, else zero.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAccountId(ByVal loginToken As Guid) As Integer
        Using db As New AccountDBEntities
            ' Count and First each run this query. Zero is the value returned when no account has
            ' the token. First has no Order By, so if several accounts share a token, which one is
            ' returned is not defined.
            Dim accountIds = (From accounts In db.Accounts
                              Where accounts.LoginToken = loginToken
                              Select accounts.AccountId)
            If accountIds.Count > 0 Then
                Return accountIds.First
            End If
            Return 0
        End Using
    End Function

    ''' <summary>
    ''' Checks if the given login name is already in use.
    ''' </summary>
    ''' <param name="userName"></param>
    ''' <returns>True if username doesn't exist, false if not.</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckUserName(ByVal userName As String) As Boolean
        ' A Nothing userName throws here. A blank or whitespace-only name returns False, so it is
        ' reported as not available. The trimmed value is only used for this check.
        If String.IsNullOrEmpty(userName.Trim) Then
            Return False
        End If
        Using db As New AccountDBEntities
            ' The lookup compares the name as given, without trimming.
            Dim matchingAccounts = (From accounts In db.Accounts
                                    Where accounts.UserName = userName
                                    Select accounts)
            ' True means the name is free.
            If matchingAccounts.Count > 0 Then
                Return False
            End If
            Return True
        End Using
    End Function

#End Region

End Class
