<%@ Page CodeBehind="Default.aspx.vb" Inherits="Admin_Default" Title="Admin Login" %>
<html>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="txtUserName" runat="server" />
        <asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />
        <asp:CheckBox ID="chkRememberMe" runat="server" Text="Remember me" />
        <asp:ImageButton ID="imgBtnLogin" runat="server" AlternateText="Login" />
        <asp:Label ID="lblError" runat="server" ForeColor="Red" />
    </form>
</body>
</html>
