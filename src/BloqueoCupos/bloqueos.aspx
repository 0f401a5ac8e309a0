<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="bloqueos.aspx.vb" Inherits="app_FuerzaVenta.bloqueos" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos</title></head>
<body>
<form id="form1" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Bloqueos</h1>
  <p><label>Fecha <asp:TextBox ID="txt_fechaID" runat="server" /></label>
     <label>Ruta <asp:DropDownList ID="lst_rutaID" runat="server" /></label></p>
  <div id="dv_infoDiasRsvID" runat="server" visible="false"><span id="sp_DifDiaID" runat="server"></span></div>
  <ul class="list"><asp:PlaceHolder ID="PlaceHolder1" runat="server" /></ul>
</form>
</body>
</html>
