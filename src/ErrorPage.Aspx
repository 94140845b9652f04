<%@ Page CodeBehind="ErrorPage.Aspx.vb" Inherits="ErrorPage" %>
<html>
<body>
    <asp:Label ID="lblError" runat="server" />
</body>
</html>
