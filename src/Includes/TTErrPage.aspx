<%@ Page Language="C#" AutoEventWireup="false" Inherits="TTErrPage" %>
<!DOCTYPE html>
<html>
<head><title>Error</title></head>
<body>
<form id="Form1" runat="server">
  <h1>An error occurred</h1>
  <p><asp:Label ID="LblErrMsg" runat="server" /></p>
  <p><a href="/UI_login.aspx">Back to the menu</a></p>
</form>
</body>
</html>
