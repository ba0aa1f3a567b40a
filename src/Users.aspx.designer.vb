Option Strict On
Option Explicit On

Partial Public Class UserList
    
    '''<summary>
    '''dgrUsers control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dgrUsers As Global.System.Web.UI.WebControls.DataGrid
    
    '''<summary>
    '''formaction control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents formaction As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    
    '''<summary>
    '''hdnuserkey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnuserkey As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
