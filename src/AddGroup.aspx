<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="AddGroup.aspx.vb" Inherits="Admin.AddGroup" EnableEventValidation="false" %>
<%-- Mono validates a radio group even when none of it is checked, so event validation is off here. --%>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Group</title>
    <link rel="stylesheet" href="style.css" />
</head>
<body>
    <form id="frmuser" runat="server">
        <asp:Label ID="lblError" runat="server" CssClass="error" />
        <p>Group name <asp:TextBox ID="txtGroupName" runat="server" /></p>
        <p>
            <asp:RadioButton ID="rdoGrand" runat="server" GroupName="filter" Text="Grant" />
            <asp:RadioButton ID="rdoDenied" runat="server" GroupName="filter" Text="Deny" />
            <asp:RadioButton ID="rdoNone" runat="server" GroupName="filter" Text="None" />
        </p>
        <asp:Repeater ID="rptRestrictionList" runat="server">
            <ItemTemplate><div><asp:CheckBox ID="chkGroup" runat="server" /></div></ItemTemplate>
        </asp:Repeater>
        <input type="hidden" id="formaction" runat="server" />
        <input type="button" value="Save" onclick="save()" />
        <input type="button" value="Close" onclick="window.parent.CloseModel()" />
    </form>
    <script>
        function save() {
            document.getElementById('formaction').value = 'save';
            document.getElementById('frmuser').submit();
        }
    </script>
</body>
</html>
