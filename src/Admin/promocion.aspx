<%@ Page Language="C#" AutoEventWireup="false" Inherits="Admin_Promocion" %>
<html>
<head id="Head1" runat="server"></head>
<body>
<form id="form1" runat="server">
<asp:Table ID="tbl_Lista" runat="server"/>
<asp:Button ID="Button1" runat="server" Text="Volver"/>
</form>
</body>
</html>
