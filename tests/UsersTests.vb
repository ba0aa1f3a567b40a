''' <summary>
''' Tests for sign-in, the session redirect and the users list. ToDefault is the script every failed
''' session check writes, so its presence means the visitor was sent to sign in. AddUser inserts
''' users straight into the database with a given gender and role number and returns the new key.
''' </summary>
Public Class UsersTests
    Private Const ToDefault As String = "window.parent.document.location.href='Default.aspx';"

    Private Shared Function AddUser(ByVal userName As String, ByVal displayName As String, ByVal gender As Integer, ByVal isManager As Integer) As String
        ' Gender 0 is male and 1 is female; isManager 1 marks a manager.
        Return Browser.Database("INSERT INTO Users (UserName, Password, DisplayName, Gender, IsManager) VALUES (@p0, 'pw', @p1, @p2, @p3); SELECT last_insert_rowid()",
                                userName, displayName, gender, isManager).ToString()
    End Function

    <Fact>
    Public Sub SignInWithTheRightPasswordReachesTheUsersList()
        Dim page = Browser.SignIn("admin", "admin").Get("Users.aspx")
        Assert.Contains("<td>admin</td>", page)
        Assert.DoesNotContain(ToDefault, page)
    End Sub

    <Fact>
    Public Sub SignInWithAWrongPasswordIsRefused()
        Dim browser As New Browser
        Assert.Contains("Invalid user name or password.", browser.Post("Default.aspx", "txtUserName", "admin", "txtPassword", "wrong", "btnSignIn", "Sign in"))
        Assert.Contains(ToDefault, browser.Get("Users.aspx"))
    End Sub

    <Theory>
    <InlineData("Users.aspx")>
    <InlineData("AddUser.aspx")>
    <InlineData("AddGroup.aspx")>
    <InlineData("Status_Online.aspx")>
    Public Sub APageWithoutSessionSendsTheVisitorToSignIn(ByVal page As String)
        Dim answer = New Browser().Get(page)
        Assert.Contains(ToDefault, answer)
        ' The response ends right after the script, so no form is rendered.
        Assert.DoesNotContain("<form", answer)
    End Sub

    <Fact>
    Public Sub TheListShowsIconsByGenderAndRoleAndEncodesTheDisplayName()
        Dim manager = AddUser("ann", "Ann", 1, 1)
        AddUser("tom", "Tom & Jerry", 0, 0)
        Dim page = Browser.SignIn("admin", "admin").Get("Users.aspx")
        Assert.Contains("<td><img src='images/admin.png' />&nbsp;Administrator</td>", page)
        Assert.Contains("<td><img src='images/female_manager.gif' />&nbsp;Ann</td>", page)
        Assert.Contains("<td><img src='images/male.gif' />&nbsp;Tom &amp; Jerry</td>", page)
        ' The manager row gets a delete link with its key, while key 1 gets none and shows the
        ' disabled delete image instead.
        Assert.Contains($"<a href='javascript:deleteuser(""{manager}"")'>", page)
        Assert.DoesNotContain("deleteuser(""1"")", page)
        Assert.Contains("images/delete_d.png", page)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheUser()
        Dim key = AddUser("gone", "Gone", 0, 0)
        ' Field names carry the master page's content placeholder prefix, as the form posts them.
        Dim page = Browser.SignIn("admin", "admin").Post("Users.aspx", "ctl00$cphMain$formaction", "deleteuser", "ctl00$cphMain$hdnuserkey", key)
        Assert.DoesNotContain("<td>gone</td>", page)
        ' COUNT(*) comes back from ExecuteScalar as a Long, hence 0L.
        Assert.Equal(0L, Browser.Database("SELECT COUNT(*) FROM Users WHERE UserName = 'gone'"))
    End Sub
End Class
