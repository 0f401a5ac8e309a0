<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="login.aspx.vb" Inherits="app_FuerzaVenta.login" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Ingreso</title></head>
<body>
<form id="frm_loginID" runat="server">
  <h1>Sistema de Bloqueos</h1>
  <p><label>Cédula <input type="text" id="inpcedulaID" runat="server" /></label></p>
  <p><label>Clave <input type="password" id="inppassID" runat="server" /></label></p>
  <p><button id="btn_loginID" runat="server" type="submit">Ingresar</button></p>
  <div id="dv_errorID" runat="server" visible="false"><asp:Label ID="lbl_errorID" runat="server" /></div>
  <p><a href="Registro.aspx">Registrarse</a> | <a href="recuperarclave.aspx">Recuperar clave</a></p>
</form>
</body>
</html>
