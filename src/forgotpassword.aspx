<%@ Page CodeBehind="forgotpassword.aspx.vb" Inherits="Admin_Forgotpassword" Title="Forgot Password" %>
<html>
<head id="Head1" runat="server"></head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="txtUserName" runat="server" />
        <asp:ImageButton ID="imgBtnSend" runat="server" AlternateText="Send" />
        <asp:Label ID="lblMessage" runat="server" />
    </form>
</body>
</html>
