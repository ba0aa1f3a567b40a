''' <summary>
''' Master page of the admin pages: the menu, the session check and the modal that shows a page
''' in an iframe.
''' </summary>
Public Class AdminMaster
    Inherits System.Web.UI.MasterPage

    Public Enum Menus
        Users
    End Enum

    Private _selectedMenu As Menus

    Public Property SelectedMenu() As Menus
        Get
            Return _selectedMenu
        End Get
        Set(ByVal value As Menus)
            _selectedMenu = value
            mnuUsers.Attributes("class") = If(value = Menus.Users, "selected", Nothing)
        End Set
    End Property

    ' Init runs before the content page's Load, so no page work is done without a valid session.
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        If Not (OM.LSPro.IsAdminUser(AccessToken()) OrElse OM.LSPro.IsManagerUser(AccessToken())) Then
            Response.Write("<script>window.parent.document.location.href='Default.aspx';</script>")
            Response.End()
        End If
    End Sub

    Public Function AccessToken() As String
        Return Session("AccessToken")
    End Function

End Class
