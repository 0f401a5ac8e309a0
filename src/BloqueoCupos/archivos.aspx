<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="archivos.aspx.vb" Inherits="app_FuerzaVenta.archivos" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Archivos</title></head>
<body>
<form id="form1" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Archivos del pasajero</h1>
  <p><label>ID del pasajero <input type="text" id="inp_idPaxID" runat="server" /></label>
     <button id="btn_consultaID" runat="server" type="submit">Consultar</button>
     <button id="Button1" runat="server" type="submit">Prueba</button></p>
  <asp:GridView ID="Grdvw_archID" runat="server" AutoGenerateColumns="false">
    <Columns>
      <asp:BoundField DataField="archivo" HeaderText="Archivo" />
      <asp:ButtonField CommandName="cn_getfileID" Text="Descargar" />
    </Columns>
  </asp:GridView>
  <div id="dv_errordirectoryID" runat="server" visible="false"><asp:Label ID="lbl_errordirectoryID" runat="server" /></div>
  <div id="dv_errorID" runat="server" visible="false"><asp:Label ID="lbl_errorID" runat="server" /></div>
  <div id="dv_regOkID" runat="server" visible="false"><asp:Label ID="lbl_RegOkID" runat="server" /></div>
</form>
</body>
</html>
