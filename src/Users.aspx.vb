''' <summary>
''' Admin page that lists users with per-user delete controls. Page_Load marks the Users menu and
''' deletes the user named in hdnuserkey when the hidden formaction field says "deleteuser". It then
''' always rebinds the grid and clears both hidden fields. Each row shows a role or gender icon
''' beside the encoded name, and admin rows get a disabled delete icon with no link.
''' </summary>
Public Class UserList
    Inherits System.Web.UI.Page

    Public ReadOnly Property Master() As AdminMaster
        Get
            ' CType throws if the page's master is not an AdminMaster.
            Return CType(MyBase.Master, AdminMaster)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Master.SelectedMenu = AdminMaster.Menus.Users

        ' The delete runs before LoadUsers, so the removed user no longer appears in the grid.
        If formaction.Value = "deleteuser" Then
            DeleteUser()
        End If

        LoadUsers()
        ' Clearing both fields stops a later postback from repeating the delete.
        formaction.Value = ""
        hdnuserkey.Value = ""

    End Sub

    Private Sub LoadUsers()
        dgrUsers.DataSource = OM.LSPro.GetAllUsers(Master.AccessToken())
        dgrUsers.DataBind()
    End Sub

    Private Sub DeleteUser()
        OM.LSPro.DeleteUser(Master.AccessToken(), hdnuserkey.Value)
    End Sub

#Region "DataGrid Items"

    Private Sub dgrUsers_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dgrUsers.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim user As OM.User = CType(e.Item.DataItem, OM.User)
            Dim img, imgGender As String

            Dim litDisplayName As Literal = CType(e.Item.FindControl("litDisplayName"), Literal)
            Dim litDelete As Literal = CType(e.Item.FindControl("litDelete"), Literal)

            img = "<img src='images/delete_d.png' border='0' title='Delete User' />"
            imgGender = String.Empty

            ' Makes one service call per bound row to check the row's user for admin status.
            If OM.LSPro.IsAdminUser(Master.AccessToken(), user.UserKey) = False Then
                img = String.Format("<a href='javascript:deleteuser(""{0}"")'><img src='images/delete.png' border='0' title='Delete User' /></a>", user.UserKey)
                imgGender = GetUserImg(user.Gender, user.IsManager)
            Else
                imgGender = "<img src='images/admin.png' />"
            End If

            ' Only the display name is HTML-encoded; the icon markup is inserted as raw HTML.
            litDisplayName.Text = String.Format("{0}&nbsp;{1}", imgGender, System.Web.HttpUtility.HtmlEncode(user.DisplayName))
            litDelete.Text = img
        End If
    End Sub

    ''' <summary>
    ''' No return type is declared, so the string comes back as Object. Any gender other than Male
    ''' gets the female image, so a non-male manager yields "&lt;img src='images/female_manager.gif'
    ''' /&gt;".
    ''' </summary>
    Private Function GetUserImg(ByVal gender As OM.Gender, ByVal ismanager As Boolean)
        Dim img As String = "<img src='images/{0}' />"
        Dim manager As String = String.Empty

        If ismanager Then
            manager = "_manager"
        End If

        If gender = OM.Gender.Male Then
            img = String.Format(img, String.Format("male{0}.gif", manager))
        Else
            img = String.Format(img, String.Format("female{0}.gif", manager))
        End If
        Return img
    End Function

#End Region

End Class
