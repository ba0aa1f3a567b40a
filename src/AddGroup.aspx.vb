Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Serves the add/edit dialog for a filter group, opened inside a parent page. Page_Load first
''' checks the session, then on the first request loads the group being edited and binds the
''' repeater of other groups. A posted hidden "save" action triggers SaveGroup. LoadGroup must run
''' before LoadRestrictions, because the repeater's ItemDataBound handler reads
''' _restrictionGroupKeys, which LoadGroup fills. Success closes the dialog through the parent's
''' CloseModel script.
''' </summary>
Public Class AddGroup
    Inherits System.Web.UI.Page

    Public ReadOnly Property GroupKey As String
        Get
            ' In a query string a "+" arrives decoded as a space, so spaces are turned back into
            ' "+" and an escaped "\/" becomes "/"; for example "ab c\/d" becomes "ab+c/d". A
            ' missing key gives an empty string, which means a new group.
            Return If(String.IsNullOrEmpty(Request("groupkey")), String.Empty, Request("groupkey").Replace(" ", "+").Replace("\/", "/"))
        End Get
    End Property

    ''' <summary>
    ''' Set only by LoadGroup on the first request. It stays Nothing for a new group, so no checkbox
    ''' is pre-checked.
    ''' </summary>
    Private _restrictionGroupKeys As String()


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ValidateSession()

        If Not Page.IsPostBack Then
            LoadGroup()
            LoadRestrictions()
        End If

        If formaction.Value = "save" Then
            SaveGroup()
        End If
        ' Cleared so that a later postback, such as a validation round-trip, does not save again
        ' unless the client sets "save" once more.
        formaction.Value = ""

    End Sub

    Private Sub LoadGroup()
        ' All radios are cleared first, so a new group opens with no type selected.
        rdoGrand.Checked = False
        rdoDenied.Checked = False
        rdoNone.Checked = False

        If String.IsNullOrEmpty(GroupKey) Then Return

        Dim grp = OM.LSPro.GetGroup(AccessToken, GroupKey)

        txtGroupName.Text = grp.GroupName
        If grp.FilterGroupType = OM.FilterGroupType.Grand Then
            rdoGrand.Checked = True
        ElseIf grp.FilterGroupType = OM.FilterGroupType.Deny Then
            rdoDenied.Checked = True
        Else
            ' Any type other than Grand or Deny is shown as None.
            rdoNone.Checked = True
        End If
        _restrictionGroupKeys = grp.RestrictionGroupKeys
    End Sub

    Private Sub LoadRestrictions()
        Dim grplist = OM.LSPro.GetAllGroups(AccessToken)
        ' The group being edited is removed so it cannot restrict itself.
        grplist = Array.FindAll(Of OM.Group)(grplist, Function(grp) grp.GroupKey <> GroupKey)

        rptRestrictionList.DataSource = grplist
        rptRestrictionList.DataBind()
    End Sub

    Private Function CollectGroupRestriction() As String()
        ' Returns Nothing both for type None and when no box is checked, never an empty array.
        If rdoNone.Checked Then Return Nothing

        Dim result As String() = Nothing
        Dim ridx As Integer = 0
        Dim chkgrp As CheckBox
        For i As Integer = 0 To rptRestrictionList.Items.Count - 1
            chkgrp = CType(rptRestrictionList.Items(i).FindControl("chkGroup"), CheckBox)
            If chkgrp.Checked Then
                ' The array grows by one slot per checked box. If items 0 and 2 are checked, the
                ' result has two keys.
                ReDim Preserve result(ridx)
                ' Reads the key that ItemDataBound stored as an attribute on the checkbox.
                result(ridx) = chkgrp.Attributes("GroupKey")
                ridx += 1
            End If
        Next
        Return result
    End Function

    Private Function SaveGroup() As Boolean
        Dim grptype As OM.FilterGroupType
        Dim grps As String() = Nothing

        Try

            If rdoGrand.Checked Then
                grptype = OM.FilterGroupType.Grand
            ElseIf rdoDenied.Checked Then
                grptype = OM.FilterGroupType.Deny
            Else
                ' This branch also covers the case where no radio is checked.
                grptype = OM.FilterGroupType.None
            End If

            If grptype <> OM.FilterGroupType.None Then
                grps = CollectGroupRestriction()
            End If

            ' An empty key creates a new group; otherwise the existing group is updated with the
            ' same values.
            If String.IsNullOrEmpty(GroupKey) Then
                OM.LSPro.CreateGroup(AccessToken, txtGroupName.Text, grptype, CollectGroupRestriction)
            Else
                OM.LSPro.UpdateGroup(AccessToken, GroupKey, txtGroupName.Text, grptype, CollectGroupRestriction)
            End If

        Catch ex As Exception
            ' On failure the message is shown, and the dialog stays open because the close script
            ' is not registered.
            lblError.Text = ex.Message
            Return False
        End Try
        ClientScript.RegisterStartupScript(Me.GetType(), "closewindow", "<script>window.parent.CloseModel()</script>")

        Return True
    End Function

    Public Sub ValidateSession()
        Dim ret As Boolean = False
        ' Access needs a non-empty session token held by an admin or a manager.
        If Not String.IsNullOrEmpty(AccessToken) Then
            ret = OM.LSPro.IsAdminUser(AccessToken)
            If Not ret Then
                ret = OM.LSPro.IsManagerUser(AccessToken)
            End If
        End If
        If Not ret Then 'redirect if failed
            Dim sb As New Text.StringBuilder
            sb.AppendLine("<script>")
            sb.AppendLine("window.parent.document.location.href='Default.aspx';")
            sb.AppendLine("</script>")
            HttpContext.Current.Response.Write(sb.ToString)
            ' Ending the response stops the page, so no loading or saving runs for a rejected
            ' user.
            HttpContext.Current.Response.End()
        End If

    End Sub

    Public Function AccessToken() As String
        ' Returns Nothing when the session has no token, which ValidateSession treats as not
        ' signed in.
        Return HttpContext.Current.Session("AccessToken")
    End Function

    Protected Sub rptRestrictionList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptRestrictionList.ItemDataBound
        ' Header, footer and separator rows have no data item and are skipped.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim grp As OM.Group
            grp = e.Item.DataItem
            Dim chk = CType(e.Item.FindControl("chkGroup"), CheckBox)
            ' Encoded because CheckBox.Text is rendered as raw HTML.
            chk.Text = HttpUtility.HtmlEncode(grp.GroupName)
            chk.Attributes.Add("GroupKey", grp.GroupKey)

            If _restrictionGroupKeys Is Nothing Then Return
            ' Pre-checks each group that the loaded group already lists as a restriction.
            If _restrictionGroupKeys.Where(Function(gk) gk = grp.GroupKey).Count > 0 Then
                chk.Checked = True
            End If
        End If
    End Sub
End Class
