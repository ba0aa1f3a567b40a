<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="Status_Online.aspx.vb" Inherits="Admin.StatusHistory" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Status history</title>
    <link rel="stylesheet" href="style.css" />
</head>
<body>
    <form id="frmStatusHistory" runat="server">
        <asp:DropDownList ID="ddlUser" runat="server" AutoPostBack="true" />
        <%-- Not kept in view state, so the grid is empty unless a user's rows were bound. --%>
        <asp:DataGrid ID="dgrStatusHistory" runat="server" AutoGenerateColumns="false" EnableViewState="false">
            <Columns>
                <asp:BoundColumn DataField="StatusDate" HeaderText="Date and time" DataFormatString="{0:yyyy-MM-dd HH:mm:ss}" />
                <asp:BoundColumn DataField="Status" HeaderText="Status" />
            </Columns>
        </asp:DataGrid>
        <asp:Label ID="lblMessage" runat="server" />
        <p><input type="button" value="Close" onclick="window.parent.CloseModel()" /></p>
    </form>
</body>
</html>
