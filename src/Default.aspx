<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="Default.aspx.vb" Inherits="Admin.SignIn" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Sign in</title>
    <link rel="stylesheet" href="style.css" />
</head>
<body>
    <form id="frmSignIn" runat="server">
        <p>User name <asp:TextBox ID="txtUserName" runat="server" /></p>
        <p>Password <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></p>
        <p><asp:Button ID="btnSignIn" runat="server" Text="Sign in" /></p>
        <asp:Label ID="lblError" runat="server" CssClass="error" />
    </form>
</body>
</html>
