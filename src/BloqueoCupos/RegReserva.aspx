<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="RegReserva.aspx.vb" Inherits="app_FuerzaVenta.RegReserva" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<%@ Register Src="~/ctr_sidebar_rigthID.ascx" TagPrefix="uc" TagName="sidebarRigth" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Consulta de cupos</title></head>
<body>
<form id="frm_regRsvID" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Consulta de cupos</h1>
  <p><label>Fecha de reserva (dd/mm/aaaa) <asp:TextBox ID="txt_fechaID" runat="server" AutoPostBack="true" /></label></p>
  <div id="dv_infoDiasRsvID" runat="server" visible="false"><span id="sp_DifDiaID" runat="server"></span></div>
  <p><label>Ruta <asp:DropDownList ID="lst_rutaID" runat="server" /></label></p>
  <p>
    <button id="btn_consltID" runat="server" type="submit">Consultar</button>
    <button id="btn_cleanConsltID" runat="server" type="submit">Limpiar</button>
  </p>
  <div id="dv_consultaID" runat="server" visible="false">
    <asp:GridView ID="grvLstConsultaID" runat="server" AutoGenerateColumns="false">
      <Columns>
        <asp:BoundField DataField="id" HtmlEncode="false" HeaderText="Id" />
        <asp:BoundField DataField="str_descripcion" HtmlEncode="false" HeaderText="Aerolínea" />
        <asp:BoundField DataField="str_vuelo" HtmlEncode="false" HeaderText="Vuelo" />
        <asp:BoundField DataField="str_ruta" HtmlEncode="false" HeaderText="Ruta" />
        <asp:BoundField DataField="str_hora_salida" HtmlEncode="false" HeaderText="Salida" />
        <asp:BoundField DataField="str_hora_llegada" HtmlEncode="false" HeaderText="Llegada" />
        <asp:BoundField DataField="int_cuposRest" HtmlEncode="false" HeaderText="Cupos" />
        <asp:BoundField DataField="str_localizador" HtmlEncode="false" HeaderText="Localizador" />
        <asp:BoundField DataField="dt_fecReserva" HtmlEncode="false" HeaderText="Fecha" DataFormatString="{0:dd/MM/yyyy}" />
        <asp:BoundField DataField="dc_tarifa" HtmlEncode="false" HeaderText="Tarifa" />
        <asp:BoundField DataField="int_moneda" HtmlEncode="false" HeaderText="Moneda" />
        <asp:BoundField DataField="total_ftu" HtmlEncode="false" HeaderText="Total" />
        <asp:BoundField DataField="id_la" HtmlEncode="false" HeaderText="" />
        <asp:BoundField DataField="id_ruta" HtmlEncode="false" HeaderText="" />
        <asp:ButtonField CommandName="regBloq" Text="Reservar" />
      </Columns>
    </asp:GridView>
  </div>
  <div id="dv_cnsltVaciaID" runat="server" visible="false"><span id="sp_errorConsltID" runat="server"></span></div>
  <uc:sidebarRigth ID="ctr_sidebarRigthID" runat="server" />
</form>
</body>
</html>
