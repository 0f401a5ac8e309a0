<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="reportes.aspx.vb" Inherits="app_FuerzaVenta.reportes" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Ventas en dólares</title></head>
<body>
<form id="frm_trvcenter_rptID" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Ventas en dólares</h1>
  <p><label>Tipo <asp:DropDownList ID="lstTipoRptID" runat="server"><asp:ListItem Value="1" Text="Ventas USD" /></asp:DropDownList></label>
     <label>Línea aérea <asp:DropDownList ID="lstlaID" runat="server" /></label>
     <label>Desde <input type="text" id="inpFecDsdID" runat="server" /></label>
     <label>Hasta <input type="text" id="inpFecHstID" runat="server" /></label>
     <button id="btn_ConsultaID" runat="server" type="submit">Consultar</button></p>
  <asp:GridView ID="grvRptVentaDolID" runat="server" AutoGenerateColumns="false" OnRowCommand="grvRptVentaDolID_RowCommand">
    <Columns>
      <asp:BoundField DataField="BOL01" HeaderText="Boleto" />
      <asp:BoundField DataField="BOL03" HeaderText="BOL03" />
      <asp:BoundField DataField="BOL04" HeaderText="BOL04" />
      <asp:BoundField DataField="BOL13" HeaderText="Tarifa" />
      <asp:BoundField DataField="TAX" HeaderText="TAX" />
      <asp:BoundField DataField="FEE" HeaderText="FEE" />
      <asp:BoundField DataField="BOL14" HeaderText="BOL14" />
      <asp:BoundField DataField="NETO" HeaderText="NETO" />
      <asp:BoundField DataField="FP" HeaderText="FP" />
      <asp:BoundField DataField="TRANS" HeaderText="TRANS" />
      <asp:BoundField DataField="BOL28" HeaderText="BOL28" />
    </Columns>
  </asp:GridView>
</form>
</body>
</html>
