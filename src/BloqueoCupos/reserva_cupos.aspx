<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="reserva_cupos.aspx.vb" Inherits="app_FuerzaVenta.reserva_cupos" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<%@ Register Src="~/ctr_sidebar_rigthID.ascx" TagPrefix="uc" TagName="sidebarRigth" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Reserva de cupos</title></head>
<body>
<form id="frm_reservaID" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Reserva de cupos</h1>
  <div id="dv_detailReservaID" runat="server">
    <p><label>Fecha de reserva <asp:TextBox ID="txt_fecRsvID" runat="server" AutoPostBack="true" /></label></p>
    <div id="dv_infoDiasRsvID" runat="server"><span id="sp_DifDiaID" runat="server"></span></div>
    <p><label>Localizador <asp:TextBox ID="txt_localizadorID" runat="server" AutoPostBack="true" /></label></p>
    <p><label>N° de vuelo <input type="text" id="inpNroVueloID" runat="server" /></label></p>
    <p><label>Línea aérea <asp:DropDownList ID="lstLaID" runat="server" /></label></p>
    <p><label>Ruta <select id="lst_RutaID" runat="server"></select></label></p>
    <p><label>Hora de salida <input type="text" id="tmp_horasdaID" runat="server" /></label>
       <label>Hora de llegada <input type="text" id="tmp_horalldaID" runat="server" /></label></p>
    <p><label>Cupos <input type="text" id="inpCuposID" runat="server" readonly="readonly" /></label>
       <label>Tarifa <input type="text" id="inpTarifaID" runat="server" readonly="readonly" /></label>
       <label>Moneda <input type="text" id="inpMonedaID" runat="server" readonly="readonly" /></label></p>
    <p><label>Observaciones <textarea id="txtObservacionesID" runat="server"></textarea></label></p>
  </div>
  <div id="dv_infoFactID" runat="server" visible="false">
    Código: <span id="codClienteID" runat="server"></span>
    Nombre: <span id="nombreClienteID" runat="server"></span>
    RIF: <span id="rifClienteID" runat="server"></span>
    NIT: <span id="nitClienteID" runat="server"></span>
    Dirección: <span id="direcClienteID" runat="server"></span>
  </div>
  <asp:GridView ID="grvCupoPaxID" runat="server" AutoGenerateColumns="false" ShowFooter="true"
      OnRowDeleting="grvCupoPaxID_RowDeleting" OnRowCommand="grvCupoPaxID_RowCommand">
    <Columns>
      <asp:BoundField DataField="RowNumber" HeaderText="#" />
      <asp:TemplateField HeaderText="Nombres"><ItemTemplate><asp:TextBox ID="txtNamePaxID" runat="server" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Apellidos"><ItemTemplate><asp:TextBox ID="txtApellPaxID" runat="server" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Cédula"><ItemTemplate><asp:TextBox ID="txtDniPaxID" runat="server" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Teléfono"><ItemTemplate><asp:TextBox ID="txtTlfnoPaxID" runat="server" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Fecha de nacimiento"><ItemTemplate><asp:TextBox ID="txtFecNcmntoPaxID" runat="server" /></ItemTemplate></asp:TemplateField>
      <asp:TemplateField HeaderText="Código de facturación">
        <ItemTemplate>
          <asp:TextBox ID="txtCodFactuID" runat="server" />
          <asp:LinkButton ID="lnkCodFactID" runat="server" CommandName="verCodFact" CommandArgument='<%# Container.DataItemIndex %>' Text="Ver" />
        </ItemTemplate>
      </asp:TemplateField>
      <asp:CommandField ShowDeleteButton="true" DeleteText="Quitar" />
      <asp:TemplateField>
        <FooterTemplate>
          <asp:Button ID="btnAddID" runat="server" Text="Agregar pasajero" OnClick="btnAddID_Click" />
          <asp:Button ID="btnSaveID" runat="server" Text="Guardar reserva" OnClick="btnSaveID_Click" />
        </FooterTemplate>
      </asp:TemplateField>
    </Columns>
  </asp:GridView>
  <div id="dv_errorID" runat="server" visible="false"><asp:Label ID="lbl_errorID" runat="server" /></div>
  <div id="dv_regOkID" runat="server" visible="false"><asp:Label ID="lbl_RegOkID" runat="server" /></div>
  <uc:sidebarRigth ID="ctr_sidebarRigthID" runat="server" />
</form>
</body>
</html>
