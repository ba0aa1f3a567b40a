''' <summary>
''' Shows one chosen user's status history to admins and managers. Page_Load first checks the
''' session's access token and ends the response with a redirect script when the caller is neither.
''' On the first request it fills the user list, preselecting the query string's userkey, and binds
''' the history grid. Later selection changes rebind the grid. While binding, rows are shaded in
''' bands by calendar day through _prevDate and _toggleStatus, which carry state from one
''' ItemDataBound call to the next.
''' </summary>
Public Class StatusHistory
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sentinel meaning no row has been bound yet, so the first row stores its date without
    ''' flipping the shading.
    ''' </summary>
    Dim _prevDate As DateTime = #1/1/1900#
    ''' <summary>
    ''' False gives grid_item and true gives grid_alternate_item; it flips once per new calendar day
    ''' after the first.
    ''' </summary>
    Dim _toggleStatus As Boolean

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, so a caller who fails the check never reaches
        ' any data loading.
        ValidateSession()
        If Not Page.IsPostBack Then
            LoadUsers()
            LoadStatusHistory()
        End If
    End Sub

#Region "Functions"

    Private Sub LoadUsers()

        ddlUser.DataSource = OM.LSPro.GetAllUsers(Session("AccessToken"))
        ddlUser.DataTextField = "DisplayName"
        ddlUser.DataValueField = "UserKey"
        ddlUser.DataBind()
        ' The placeholder's empty value is what LoadStatusHistory treats as no user selected.
        ddlUser.Items.Insert(0, New ListItem("-- Select One --", ""))

        If Not String.IsNullOrEmpty(Request("userkey")) Then
            ' Query-string decoding turns "+" into a space, so it is restored before matching. A key
            ' that no listed user has, such as a stale link's, leaves the placeholder selected.
            Dim userkey = Request("userkey").Replace(" ", "+").Replace("\/", "/")
            If ddlUser.Items.FindByValue(userkey) IsNot Nothing Then ddlUser.SelectedValue = userkey
        End If
    End Sub

    Private Sub LoadStatusHistory()

        lblMessage.Text = ""
        ' With no user selected, no history is requested and the message stays blank.
        If String.IsNullOrEmpty(ddlUser.SelectedValue) Then
            Exit Sub
        End If

        dgrStatusHistory.DataSource = OM.LSPro.GetUserStatusHistory(Session("AccessToken"), ddlUser.SelectedValue)
        dgrStatusHistory.DataBind()

        ' An empty history binds no rows, so a count of zero triggers the message.
        If dgrStatusHistory.Items.Count = 0 Then
            lblMessage.Text = "There is no history information to display."
        End If

    End Sub

#End Region

#Region "DataGrid Items"

    Protected Sub dgrStatusHistory_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgrStatusHistory.ItemDataBound

        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then

            ' DataItem is typed as Object, so StatusDate is resolved late-bound at run time and
            ' each bound item must expose it.
            Dim dt As DateTime = e.Item.DataItem.StatusDate

            ' The dates are compared, so rows switch shading when the date differs from the
            ' previous row's.
            If (_prevDate.Date <> dt.Date) Then
                ' Example: rows dated day A, day A, day B, day C get grid_item, grid_item,
                ' grid_alternate_item, grid_item.
                If _prevDate <> #1/1/1900# Then
                    _toggleStatus = Not _toggleStatus
                End If
                ' The full timestamp is stored, but only its .Date part is compared.
                _prevDate = dt
            End If

            e.Item.CssClass = "grid_item"
            If _toggleStatus Then
                e.Item.CssClass = "grid_alternate_item"
            End If

        End If
    End Sub

#End Region

    Private Sub ddlUser_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlUser.SelectedIndexChanged
        ' Page_Load skips loading on postbacks, so this handler is what refreshes the grid for a
        ' newly chosen user.
        LoadStatusHistory()
    End Sub

#Region "Helpers"

    Public Sub ValidateSession()
        Dim validate As Boolean = False
        ' A missing or empty token skips both role checks and leads straight to the redirect.
        If Not String.IsNullOrEmpty(AccessToken()) Then
            validate = OM.LSPro.IsAdminUser(AccessToken())
            If validate = False Then
                validate = OM.LSPro.IsManagerUser(AccessToken())
            End If
        End If

        If validate = False Then
            Dim script As New Text.StringBuilder()
            script.AppendLine("<script>")
            ' Sets the parent window's location, so the enclosing frame leaves the page, not just
            ' this page.
            script.AppendLine("window.parent.document.location.href='Default.aspx';")
            script.AppendLine("</script>")

            System.Web.HttpContext.Current.Response.Write(script.ToString())
            System.Web.HttpContext.Current.Response.End()
        End If

    End Sub

    Public Function AccessToken() As String
        Return System.Web.HttpContext.Current.Session("AccessToken")
    End Function

#End Region

End Class
