<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="RsvConfig.aspx.vb" Inherits="app_FuerzaVenta.RsvConfig" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Cupos por localizador</title></head>
<body>
<form id="form1" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Cupos por localizador</h1>
  <p><label>Localizador <input type="text" id="inpLocalizadorID" runat="server" /></label>
     <label>Cupos <input type="text" id="inp_cuposID" runat="server" /></label></p>
  <asp:RadioButtonList ID="rbtn_monedaID" runat="server" AutoPostBack="true" RepeatDirection="Horizontal">
    <asp:ListItem Value="1" Text="Bs.F" Selected="True" />
    <asp:ListItem Value="2" Text="USD" />
  </asp:RadioButtonList>
  <p><label>Línea aérea <asp:DropDownList ID="lst_laID" runat="server" /></label>
     <label>Vuelo <input type="text" id="inp_vueloID" runat="server" /></label></p>
  <p><label>Ruta <asp:DropDownList ID="lst_rutaID" runat="server" AutoPostBack="true" /></label>
     <label>Fecha de reserva (dd/mm/aaaa) <asp:TextBox ID="txt_fechaID" runat="server" /></label></p>
  <p><label>Tarifa <input type="text" id="inp_tarifaID" runat="server" /></label>
     <label>% Comisión <input type="text" id="txt_porcCmsnID" runat="server" /></label>
     <label>IVA boleto <input type="text" id="txt_ivaTKtID" runat="server" /></label>
     <label>Tasas boleto <input type="text" id="txt_taxTktID" runat="server" /></label>
     <label>Service fee <asp:TextBox ID="txt_servFeeID" runat="server" AutoPostBack="true" /></label>
     <label>Vigente hasta <input type="text" id="txt_VgncHstID" runat="server" /></label></p>
  <h3>Factura del cliente</h3>
  <p>Tarifa <span id="lblClnt_TarifaID" runat="server">0.00</span>
     IVA <span id="lblClnt_IvaID" runat="server">0.00</span>
     Tasas y comisión <span id="lblClnt_TaxCmsID" runat="server">0.00</span>
     Total tarifa <span id="lblClnt_TotalTfaID" runat="server">0.00</span></p>
  <p>Service fee <span id="lblClnt_ServFeeID" runat="server">0.00</span>
     IVA service fee <span id="lblClnt_IvaServfeeID" runat="server">0.00</span>
     Total service fee <span id="lblClnt_TotalServFeeID" runat="server">0.00</span>
     Total factura <span id="lblClnt_TotalFactID" runat="server">0.00</span></p>
  <h3>Proveedor</h3>
  <p>Monto neto <span id="lblProv_MontoNtID" runat="server">0.00</span>
     Comisión <span id="lblProv_ComsnID" runat="server">0.00</span>
     IVA comisión <span id="lblProv_IvaComsnID" runat="server">0.00</span>
     Monto bruto <span id="lblProv_MontoBrtID" runat="server">0.00</span>
     Total a pagar <span id="lblProv_TotalPagarID" runat="server">0.00</span></p>
  <h3>Comisiones</h3>
  <p>Monto Flas <span id="lblComs_MontoFlasID" runat="server">0.00</span>
     Monto QV <span id="lblComs_MontoQvID" runat="server">0.00</span>
     Producto <span id="lblComs_ProdctID" runat="server">0.00</span>
     Total <span id="lblComs_TotalID" runat="server">0.00</span></p>
  <table>
    <tr><th></th><th>Monto neto proveedor</th><th>Comisionable</th></tr>
    <tr><td>Tarifa</td><td id="tdTfaTkt_MntNtProvID" runat="server">0.00</td><td id="tdTfaTkt_ComsID" runat="server">0.00</td></tr>
    <tr><td>IVA</td><td id="tdIvaTkt_MntNtProvID" runat="server">0.00</td><td id="tdIvaTkt_ComsID" runat="server">0.00</td></tr>
    <tr><td>Tasas</td><td id="tdTaxTkt_MntNtProvID" runat="server">0.00</td><td id="tdTaxTkt_ComsID" runat="server">0.00</td></tr>
    <tr><td>Total servicios</td><td id="tdTtlServ_MntNtProvID" runat="server">0.00</td><td id="tdTtlServ_ComsID" runat="server">0.00</td></tr>
    <tr><td>Total proveedor</td><td id="tdTtlProv_MntNtProvID" runat="server">0.00</td><td id="tdTtlProv_ComsID" runat="server">0.00</td></tr>
  </table>
  <p><button id="btn_RegGuardarID" runat="server" type="submit">Guardar</button></p>
  <div id="dv_errorID" runat="server" visible="false"><asp:Label ID="lbl_errorID" runat="server" /></div>
  <div id="dv_regOkID" runat="server" visible="false"><asp:Label ID="lbl_RegOkID" runat="server" /></div>
</form>
</body>
</html>
