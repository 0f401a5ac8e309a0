<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="recuperarclave.aspx.vb" Inherits="app_FuerzaVenta.recuperarclave" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Recuperar clave</title></head>
<body>
<form id="form1" runat="server">
  <h1>Recuperar clave</h1>
  <p><label>Cédula <asp:TextBox ID="txt_cedulaID" runat="server" /></label></p>
  <p><button id="btnRegID" runat="server" type="submit">Enviar</button></p>
  <div id="dv_errorID" runat="server"><asp:Label ID="lbl_errorID" runat="server" /></div>
  <div id="dv_regOkID" runat="server"><asp:Label ID="lbl_RegOkID" runat="server" /></div>
  <p><a href="login.aspx">Volver</a></p>
</form>
</body>
</html>
