<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="consulta_cupos.aspx.vb" Inherits="app_FuerzaVenta.consulta_cupos" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Consulta de reservas</title></head>
<body>
<form id="form1" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Reservas</h1>
  <asp:DropDownList ID="DropDownList1" runat="server" />
  <asp:PlaceHolder ID="PlaceHolder1" runat="server" />
</form>
</body>
</html>
