''' <summary>
''' Tests for the user page that post AddUser.aspx forms through Browser and read the saved columns
''' back with Browser.Database. NewManager seeds two groups and a female manager in Sales with the
''' password 'old' and returns her key. The tests cover adding, editing, changing the password with
''' its flag field, uploading a photo, and showing a back-end error.
''' </summary>
Public Class AddUserTests
    ''' <summary>
    ''' Both uploads send these same bytes, so only the file name differs between them.
    ''' </summary>
    Private Shared ReadOnly Png As Byte() = {&H89, &H50, &H4E, &H47, 0, 1, 2, 3}

    Private Shared Function UserKey(ByVal userName As String) As String
        ' The null-conditional call returns Nothing when no row matches, which the refused-upload
        ' check relies on.
        Return Browser.Database("SELECT UserKey FROM Users WHERE UserName = @p0", userName)?.ToString()
    End Function

    Private Shared Function NewManager(ByVal userName As String) As String
        Browser.Database("INSERT INTO Groups (GroupName, FilterGroupType) VALUES ('Sales', 2), ('Support', 2) ON CONFLICT DO NOTHING")
        Browser.Database("INSERT INTO Users (UserName, Password, DisplayName, Gender, GroupName, IsManager) VALUES (@p0, 'old', 'Eve', 1, 'Sales', 1)", userName)
        Return UserKey(userName)
    End Function

    <Fact>
    Public Sub AddSavesEveryFieldAndClosesTheModal()
        NewManager("seed")
        Dim admin = Browser.SignIn("admin", "admin")
        Dim page = admin.Post("AddUser.aspx", "txtDisplayName", "Sam", "gender", "rdoMale", "ddlGroup", "Support", "txtEmail", "sam@example.org",
                                "txtPhone", "555", "chkRole", "on", "txtUserName", "sam", "txtPassword", "secret", "formaction", "save")
        Assert.Contains("window.parent.CloseModel()", page)
        ' rdoMale is stored as 0 and a checked role box as 1; the password column holds exactly
        ' the posted text.
        Assert.Equal("Sam|Support|sam@example.org|555|0|1|secret",
                     Browser.Database("SELECT DisplayName || '|' || GroupName || '|' || Email || '|' || Phone || '|' || Gender || '|' || IsManager || '|' || Password FROM Users WHERE UserName = 'sam'"))
        Assert.Contains("<td>sam</td>", admin.Get("Users.aspx"))
    End Sub

    <Fact>
    Public Sub EditLoadsTheUserAndSavesTheChanges()
        Dim key = NewManager("eve")
        Dim admin = Browser.SignIn("admin", "admin")
        Dim page = admin.Get("AddUser.aspx?userkey=" & key)
        Assert.Contains("value=""Eve""", page)
        Assert.Matches("id=""rdoFemale""[^>]*checked", page)
        Assert.Contains("<option selected=""selected"" value=""Sales"">", page)
        Assert.Matches("id=""chkRole""[^>]*checked", page)
        ' On edit, the password box comes disabled.
        Assert.Contains("disabled", Regex.Match(page, "<input[^>]*txtPassword[^>]*>").Value)
        ' The user with key 1 shows the role box disabled and checked, labelled Administrator.
        Assert.Matches("id=""chkRole""[^>]*disabled[^>]*checked[^<]*<label[^>]*>Administrator", admin.Get("AddUser.aspx?userkey=1"))

        admin.Post("AddUser.aspx?userkey=" & key, "txtDisplayName", "Eva", "gender", "rdoMale", "ddlGroup", "Support", "txtUserName", "eve", "formaction", "save")
        ' Leaving out chkRole clears IsManager, and leaving out hdneditpassw keeps the old
        ' password.
        Assert.Equal("Eva|Support|0|0|old", Browser.Database("SELECT DisplayName || '|' || GroupName || '|' || Gender || '|' || IsManager || '|' || Password FROM Users WHERE UserKey = @p0", key))
    End Sub

    <Fact>
    Public Sub ChangedPasswordSignsInAndTheOldOneNoLonger()
        Dim key = NewManager("pat")
        ' The password is only replaced when hdneditpassw is posted as true.
        Browser.SignIn("admin", "admin").Post("AddUser.aspx?userkey=" & key, "txtDisplayName", "Pat", "gender", "rdoFemale", "ddlGroup", "Sales", "chkRole", "on",
                                              "txtUserName", "pat", "txtPassword", "new", "hdneditpassw", "true", "formaction", "save")
        Assert.Contains("<td>pat</td>", Browser.SignIn("pat", "new").Get("Users.aspx"))
        ' A sign-in with the old password stores no token, so the list page redirects instead of
        ' listing users.
        Assert.DoesNotContain("<td>pat</td>", Browser.SignIn("pat", "old").Get("Users.aspx"))
    End Sub

    <Fact>
    Public Sub APictureIsStoredAsThePhotoAndAnyOtherFileIsRefused()
        Dim admin = Browser.SignIn("admin", "admin")
        admin.PostFile("AddUser.aspx", "face.PNG", Png, "txtDisplayName", "Kim", "txtUserName", "kim", "txtPassword", "x", "formaction", "save")
        ' The uploaded bytes are stored unchanged as the photo.
        Assert.Equal(Png, Browser.Database("SELECT Photo FROM Users WHERE UserName = 'kim'"))

        Dim page = admin.PostFile("AddUser.aspx", "notes.txt", Png, "txtDisplayName", "Lee", "txtUserName", "lee", "txtPassword", "x", "formaction", "save")
        Assert.Contains("Invalid File!", page)
        ' The same bytes under a non-picture name are refused, and no user is created.
        Assert.Null(UserKey("lee"))
    End Sub

    <Fact>
    Public Sub ABackEndErrorShowsOnThePage()
        ' The name duplicates an existing account, so the database's UNIQUE error is what must
        ' reach lblError.
        Dim page = Browser.SignIn("admin", "admin").Post("AddUser.aspx", "txtDisplayName", "Twin", "txtUserName", "admin", "txtPassword", "x", "formaction", "save")
        Assert.Matches("id=""lblError""[^>]*>[^<]*UNIQUE", page)
        Assert.DoesNotContain("CloseModel()</script>", page)
    End Sub
End Class
