''' <summary>
''' Tests for the group page that drive AddGroup.aspx through Browser and check the outcome straight
''' in the database. GroupKey seeds groups by name and returns their keys. CheckBox finds a
''' restriction box's generated field name by its label in a page fetched beforehand, so each post
''' depends on a page loaded before it. The edit test also checks that a rename reaches the users
''' filed under the old name.
''' </summary>
Public Class AddGroupTests
    Private Shared Function GroupKey(ByVal groupName As String) As String
        ' The conflict clause lets a second call with the same name keep the first row, so the
        ' SELECT returns that row's key. Type 2 is None.
        Return Browser.Database("INSERT INTO Groups (GroupName, FilterGroupType) VALUES (@p0, 2) ON CONFLICT DO NOTHING; SELECT GroupKey FROM Groups WHERE GroupName = @p0", groupName).ToString()
    End Function

    ''' <summary>
    ''' The name of the restriction list's check box that is labelled with the group's name.
    ''' </summary>
    Private Shared Function CheckBox(ByVal page As String, ByVal groupName As String) As String
        ' When no label matches, the failed Match yields an empty group value, so the post would
        ' send a field with an empty name.
        Return Regex.Match(page, "name=""([^""]*)""[^>]*/><label[^>]*>" & groupName & "<").Groups(1).Value
    End Function

    <Fact>
    Public Sub AddSavesTheNameTypeAndCheckedRestrictions()
        Dim keys = {GroupKey("North"), GroupKey("South")}
        ' This group is seeded but left unchecked, so the stored list must hold only the two
        ' checked keys, in order.
        GroupKey("East")
        Dim admin = Browser.SignIn("admin", "admin")
        Dim form = admin.Get("AddGroup.aspx")
        Dim page = admin.Post("AddGroup.aspx", "txtGroupName", "Field", "filter", "rdoDenied", CheckBox(form, "North"), "on", CheckBox(form, "South"), "on", "formaction", "save")
        Assert.Contains("window.parent.CloseModel()", page)
        ' rdoDenied is stored as 1, and the checked keys are joined by a comma.
        Assert.Equal($"1|{keys(0)},{keys(1)}", Browser.Database("SELECT FilterGroupType || '|' || RestrictionGroupKeys FROM Groups WHERE GroupName = 'Field'"))
        ' The new group appears in the user page's drop-down with its name as the value, since
        ' users keep groups by name.
        Assert.Contains("<option value=""Field"">Field</option>", admin.Get("AddUser.aspx"))
    End Sub

    <Fact>
    Public Sub EditLoadsTheGroupAndSavesTheChanges()
        Dim west = GroupKey("West")
        Dim central = GroupKey("Central")
        Dim key = Browser.Database("INSERT INTO Groups (GroupName, FilterGroupType, RestrictionGroupKeys) VALUES ('Office', 1, @p0); SELECT last_insert_rowid()", west).ToString()
        Dim admin = Browser.SignIn("admin", "admin")
        Dim page = admin.Get("AddGroup.aspx?groupkey=" & key)
        Assert.Contains("value=""Office""", page)
        ' The stored type 1 selects the Denied radio on load, and only the stored key is checked.
        Assert.Matches("id=""rdoDenied""[^>]*checked", page)
        Assert.Matches("checked=""checked"" /><label[^>]*>West<", page)
        Assert.DoesNotMatch("checked=""checked"" /><label[^>]*>Central<", page)
        ' The group being edited is not offered in its own restriction list.
        Assert.DoesNotMatch("<label[^>]*>Office<", page)

        Browser.Database("INSERT INTO Users (UserName, Password, GroupName) VALUES ('olga', 'pw', 'Office')")
        ' Only Central is posted as checked, so West drops out of the saved list, and rdoGrand
        ' saves 0.
        admin.Post("AddGroup.aspx?groupkey=" & key, "txtGroupName", "Head office", "filter", "rdoGrand", CheckBox(page, "Central"), "on", "formaction", "save")
        Assert.Equal("Head office|0|" & central, Browser.Database("SELECT GroupName || '|' || FilterGroupType || '|' || RestrictionGroupKeys FROM Groups WHERE GroupKey = @p0", key))
        Assert.Equal("Head office", Browser.Database("SELECT GroupName FROM Users WHERE UserName = 'olga'"))
    End Sub

    <Fact>
    Public Sub AGroupNameWithMarkupIsShownAsText()
        GroupKey("<b>Bold</b>")
        Browser.Database("INSERT INTO Users (UserName, Password, GroupName) VALUES ('bea', 'pw', '<b>Bold</b>')")
        Dim admin = Browser.SignIn("admin", "admin")
        ' Both pages must HTML-encode the name rather than render its markup.
        Assert.Contains(">&lt;b&gt;Bold&lt;/b&gt;</label>", admin.Get("AddGroup.aspx"))
        Assert.Contains("<td>&lt;b&gt;Bold&lt;/b&gt;</td>", admin.Get("Users.aspx"))
    End Sub
End Class
