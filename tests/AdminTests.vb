''' <summary>
''' Takes two admin users through AccountController: both are added as account managers, found by
''' id, login and name, assigned to an account, replaced on it, and finally demoted. They share a
''' surname with its spaces removed, so it stays one word in the space-separated names given to
''' GetAccountManagerByName. Steps depend on earlier ones: user ids come from GetAllAccountManagers
''' after AddAdmin, and later checks read what UpdateAccount and UpdateAdminUser stored.
''' </summary>
Public Class AdminTests

    <Fact>
    Public Sub AdminUsersAndAccountManagersAreStoredAndFound()
        Dim lastName As String = Unique("Lee").Replace(" ", "")
        Dim ann As New Contact With {.FirstName = "Ann", .MiddleName = "Marie", .LastName = lastName, .EmailAddress = "ann@example.com"}
        Dim login As String = Unique("ann")
        ' AddAdmin must fill ann.Id on the contact passed in, since managers are matched on it
        ' below.
        AccountController.AddAdmin(ann, login, "pw1", True)
        Dim bob As New Contact With {.FirstName = "Bob", .LastName = lastName}
        AccountController.AddAdmin(bob, Unique("bob"), "pw2", True)

        Dim annId As Guid = Assert.Single(AccountController.GetAllAccountManagers(), Function(m) m.Contact.Id = ann.Id).UserId
        Dim bobId As Guid = Assert.Single(AccountController.GetAllAccountManagers(), Function(m) m.Contact.Id = bob.Id).UserId
        Assert.Equal(login, AccountController.GetAdminUser(annId).Login)
        Assert.Equal("Marie", AccountController.GetUserById(annId).Contacts.MiddleName)
        Assert.Equal("Ann " & lastName, AccountController.GetUserNameById(annId))
        Assert.Equal("ann@example.com", AccountController.GetAdminUserContact(annId).EmailAddress)
        Assert.True(AccountController.IsAdminAccountManager(annId))
        Assert.False(AccountController.CheckAdminLoginName(login))
        Assert.False(AccountController.CheckAdminLoginName(" "))
        Assert.True(AccountController.CheckAdminLoginName(Unique("free")))
        ' Name lookup accepts first and last alone, with the middle initial, or with the full
        ' middle name; a different middle name or the surname alone gives Nothing.
        Assert.Equal(ann.Id, AccountController.GetAccountManagerByName("Ann " & lastName).Id)
        Assert.Equal(ann.Id, AccountController.GetAccountManagerByName("Ann M " & lastName).Id)
        Assert.Equal(ann.Id, AccountController.GetAccountManagerByName("Ann Marie " & lastName).Id)
        Assert.Null(AccountController.GetAccountManagerByName("Ann Mary " & lastName))
        Assert.Null(AccountController.GetAccountManagerByName(lastName))

        ' An account managed by Ann.
        Dim account As Account = NewAccount(NewService())
        account.AccountManagers.Add(New AccountManager With {.UserId = annId})
        AccountController.AddAccount(account)
        Assert.Equal(annId, Assert.Single(AccountController.GetAccountManagers(account.Id)).UserId)
        Assert.Equal(account.Id, Assert.Single(AccountController.GetAccountsByAccountManager(annId)).Id)
        ' Names come back as text. Bob is unassigned, while Ann, who already manages this account,
        ' must be absent in her first, middle and last form.
        Dim unassigned As List(Of String) = AccountController.GetUnassignedAccountManagers(account.Id)
        Assert.Contains("Bob " & lastName, unassigned)
        Assert.DoesNotContain("Ann Marie " & lastName, unassigned)

        ' Bob takes over.
        Dim loaded As Account = AccountController.GetAccountById(account.Id)
        ' The list is replaced wholesale, so UpdateAccount must drop Ann's row as well as add
        ' Bob's.
        loaded.AccountManagers = New List(Of AccountManager) From {New AccountManager With {.UserId = bobId}}
        AccountController.UpdateAccount(loaded)
        Assert.Equal(bobId, Assert.Single(AccountController.GetAccountManagers(account.Id)).UserId)
        Assert.Empty(AccountController.GetAccountsByAccountManager(annId))

        Dim admin As DataEntities.AdminUsers = AccountController.GetAdminUser(annId)
        admin.Password = "pw3"
        admin.IsAccountManager = False
        ' Clearing IsAccountManager takes Ann out of both the manager check and the list of all
        ' managers.
        AccountController.UpdateAdminUser(admin)
        Assert.Equal("pw3", AccountController.GetAdminUser(annId).Password)
        Assert.False(AccountController.IsAdminAccountManager(annId))
        Assert.DoesNotContain(AccountController.GetAllAccountManagers(), Function(m) m.UserId = annId)
    End Sub

End Class
