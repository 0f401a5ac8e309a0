<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="mailTest.aspx.vb" Inherits="app_FuerzaVenta.mailTest" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Prueba de correo</title></head>
<body>
<form id="form1" runat="server">
  <p>Prueba de correo</p>
</form>
</body>
</html>
