<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="Registro.aspx.vb" Inherits="app_FuerzaVenta.registro" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Registro</title></head>
<body>
<form id="form1" runat="server">
  <h1>Registro de asesor</h1>
  <p><label>Cédula <asp:TextBox ID="txt_cedulaID" runat="server" /></label></p>
  <p><label><input type="checkbox" id="inpFreeID" runat="server" /> Asesor freelance</label></p>
  <p><label>Código SIPRO <asp:TextBox ID="txt_codSiproID" runat="server" /></label></p>
  <p><label>Correo <asp:TextBox ID="txt_emailFreeID" runat="server" /></label></p>
  <p><label>Clave <input type="password" id="inpClaveID" runat="server" /></label></p>
  <p><label>Repita la clave <input type="password" id="inpClaveBID" runat="server" /></label></p>
  <p><button id="btnRegID" runat="server" type="submit">Registrar</button></p>
  <div id="dv_errorID" runat="server"><asp:Label ID="lbl_errorID" runat="server" /></div>
  <p><a href="login.aspx">Volver</a></p>
</form>
</body>
</html>
