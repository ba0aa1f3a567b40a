''' <summary>
''' Tests for the status history page that seed StatusHistory rows straight into the database and
''' read the grid's rendered rows. One test checks the newest-first order and the day shading; the
''' other checks the empty-history message and the placeholder choice, each reached by a postback
''' that raises ddlUser's change event.
''' </summary>
Public Class StatusHistoryTests
    <Fact>
    Public Sub HistoryIsListedNewestFirstAndShadedByDate()
        Dim key = Browser.Database("INSERT INTO Users (UserName, Password, DisplayName) VALUES ('ray', 'pw', 'Ray'); SELECT last_insert_rowid()").ToString()
        ' Three rows are inserted out of order; two share a day and one is a month earlier.
        Browser.Database("INSERT INTO StatusHistory VALUES (@p0, '2026-11-05 08:00:00', 'Away'), (@p0, '2026-12-05 10:00:00', 'Online'), (@p0, '2026-12-05 09:00:00', 'Offline')", key)
        Dim page = Browser.SignIn("admin", "admin").Get("Status_Online.aspx?userkey=" & key)
        Assert.Contains($"<option selected=""selected"" value=""{key}"">Ray</option>", page)
        Dim rows = Regex.Matches(page, "<tr class=""(\w+)"">\s*<td>([^<]*)</td><td>([^<]*)</td>").Cast(Of Match).Select(Function(m) $"{m.Groups(1)} {m.Groups(2)} {m.Groups(3)}")
        ' The first day's two rows stay grid_item, because the first row only records its date;
        ' the earlier day flips the shading to grid_alternate_item.
        Assert.Equal({"grid_item 2026-12-05 10:00:00 Online", "grid_item 2026-12-05 09:00:00 Offline", "grid_alternate_item 2026-11-05 08:00:00 Away"}, rows)
    End Sub

    <Fact>
    Public Sub AUserWithoutRowsGetsTheMessageAndThePlaceholderListsNothing()
        Dim key = Browser.Database("INSERT INTO Users (UserName, Password, DisplayName) VALUES ('quiet', 'pw', 'Quiet'); SELECT last_insert_rowid()").ToString()
        ' Only user 1 gets a row, so the chosen user has none.
        Browser.Database("INSERT INTO StatusHistory VALUES (1, '2026-12-01 10:00:00', 'Online')")
        Dim admin = Browser.SignIn("admin", "admin")
        ' Posting __EVENTTARGET as ddlUser raises SelectedIndexChanged; on postback the
        ' query-string key is not applied again.
        Dim page = admin.Post("Status_Online.aspx?userkey=1", "ddlUser", key, "__EVENTTARGET", "ddlUser")
        Assert.Contains("There is no history information to display.", page)
        Assert.DoesNotContain("<tr class", page)
        ' The empty placeholder value makes LoadStatusHistory clear the message and bind nothing.
        page = admin.Post("Status_Online.aspx?userkey=1", "ddlUser", "", "__EVENTTARGET", "ddlUser")
        Assert.DoesNotContain("There is no history", page)
        Assert.DoesNotContain("<tr class", page)
    End Sub
End Class
