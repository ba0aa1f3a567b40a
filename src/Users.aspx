<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="Users.aspx.vb" Inherits="Admin.UserList" MasterPageFile="AdminMaster.master" %>
<asp:Content ContentPlaceHolderID="cphMain" runat="server">
    <input type="button" value="Add user" onclick="OpenModel('AddUser.aspx')" />
    <input type="button" value="Add group" onclick="OpenModel('AddGroup.aspx')" />
    <asp:DataGrid ID="dgrUsers" runat="server" AutoGenerateColumns="false">
        <Columns>
            <asp:TemplateColumn HeaderText="Name">
                <ItemTemplate><asp:Literal ID="litDisplayName" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="UserName" HeaderText="User name" />
            <asp:BoundColumn DataField="Email" HeaderText="Email" />
            <asp:TemplateColumn HeaderText="Group">
                <ItemTemplate><%# HttpUtility.HtmlEncode(Eval("GroupName")) %></ItemTemplate>
            </asp:TemplateColumn>
            <asp:HyperLinkColumn Text="Edit" DataNavigateUrlField="UserKey" DataNavigateUrlFormatString="javascript:OpenModel('AddUser.aspx?userkey={0}')" />
            <asp:HyperLinkColumn Text="History" DataNavigateUrlField="UserKey" DataNavigateUrlFormatString="javascript:OpenModel('Status_Online.aspx?userkey={0}')" />
            <asp:TemplateColumn>
                <ItemTemplate><asp:Literal ID="litDelete" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="hidden" id="formaction" runat="server" clientidmode="Static" />
    <input type="hidden" id="hdnuserkey" runat="server" clientidmode="Static" />
    <script>
        function deleteuser(key) {
            if (!confirm('Delete this user?')) return;
            document.getElementById('formaction').value = 'deleteuser';
            document.getElementById('hdnuserkey').value = key;
            document.forms[0].submit();
        }
    </script>
</asp:Content>
