<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="test_grid.aspx.vb" Inherits="app_FuerzaVenta.test_grid" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Prueba de grilla</title></head>
<body>
<form id="form1" runat="server">
  <asp:GridView ID="gvCustomers" runat="server" />
  <p><label>Nombre <asp:TextBox ID="txtName" runat="server" /></label>
     <label>País <asp:TextBox ID="txtCountry" runat="server" /></label>
     <asp:Button ID="btnAdd" runat="server" Text="Agregar" /></p>
</form>
</body>
</html>
