<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="AddUser.aspx.vb" Inherits="Admin.AddUser" EnableEventValidation="false" %>
<%-- Mono validates a radio group even when none of it is checked, so event validation is off here. --%>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>User</title>
    <link rel="stylesheet" href="style.css" />
</head>
<body>
    <form id="frmuser" runat="server" enctype="multipart/form-data">
        <asp:Label ID="lblError" runat="server" CssClass="error" />
        <table>
            <tr><td>Display name</td><td><asp:TextBox ID="txtDisplayName" runat="server" /></td></tr>
            <tr><td>Gender</td><td><asp:RadioButton ID="rdoMale" runat="server" GroupName="gender" Text="Male" /> <asp:RadioButton ID="rdoFemale" runat="server" GroupName="gender" Text="Female" /></td></tr>
            <tr><td>Group</td><td><asp:DropDownList ID="ddlGroup" runat="server" /></td></tr>
            <tr><td>Email</td><td><asp:TextBox ID="txtEmail" runat="server" /></td></tr>
            <tr><td>Phone</td><td><asp:TextBox ID="txtPhone" runat="server" /></td></tr>
            <tr><td>Role</td><td><asp:CheckBox ID="chkRole" runat="server" Text="Manager" /></td></tr>
            <tr><td>Photo</td><td><asp:FileUpload ID="flePhoto" runat="server" /></td></tr>
            <tr><td>User name</td><td><asp:TextBox ID="txtUserName" runat="server" /></td></tr>
            <tr>
                <td>Password</td>
                <td>
                    <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
                    <a id="lnkEdit" runat="server" href="javascript:editPassword(true)">Edit</a>
                    <a id="lnkPasswCancel" runat="server" href="javascript:editPassword(false)">Cancel</a>
                </td>
            </tr>
        </table>
        <input type="hidden" id="hdneditpassw" runat="server" />
        <input type="hidden" id="formaction" runat="server" />
        <input type="button" value="Save" onclick="save()" />
        <input type="button" value="Close" onclick="window.parent.CloseModel()" />
    </form>
    <script>
        function editPassword(edit) {
            document.getElementById('txtPassword').disabled = !edit;
            document.getElementById('hdneditpassw').value = edit ? 'true' : 'false';
        }
        function save() {
            document.getElementById('formaction').value = 'save';
            document.getElementById('frmuser').submit();
        }
    </script>
</body>
</html>
