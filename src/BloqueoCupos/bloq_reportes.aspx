<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="bloq_reportes.aspx.vb" Inherits="app_FuerzaVenta.bloq_reportes" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<%@ Register Src="~/ctr_footerID.ascx" TagPrefix="uc" TagName="footer" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Reporte de pasajeros</title></head>
<body>
<form id="form1" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Reporte de pasajeros</h1>
  <p>
    <label>Reporte <asp:DropDownList ID="lstReportesID" runat="server">
      <asp:ListItem Value="1" Text="Pasajeros emitidos" />
      <asp:ListItem Value="2" Text="Todos los pasajeros" />
    </asp:DropDownList></label>
    <label>Moneda <asp:DropDownList ID="lstMonedaID" runat="server">
      <asp:ListItem Value="0" Text="Todas" />
      <asp:ListItem Value="1" Text="Bs.F" />
      <asp:ListItem Value="2" Text="USD" />
    </asp:DropDownList></label>
    <button id="btnConsultaID" runat="server" type="submit">Consultar</button>
  </p>
  <asp:GridView ID="grvBloqEmitidosID" runat="server" AutoGenerateColumns="false" OnRowCommand="grvBloqEmitidosID_RowCommand">
    <Columns>
      <asp:BoundField DataField="Pax" HeaderText="Pasajero" />
      <asp:BoundField DataField="int_cedula" HeaderText="Cédula" />
      <asp:BoundField DataField="int_nroReserva" HeaderText="N° Reserva" />
      <asp:BoundField DataField="str_localizador" HeaderText="Localizador" />
      <asp:BoundField DataField="str_ruta" HeaderText="Ruta" />
      <asp:BoundField DataField="str_nombre" HeaderText="Asesor" />
      <asp:BoundField DataField="dt_fecReserva" HeaderText="Fecha de reserva" DataFormatString="{0:dd/MM/yyyy}" />
      <asp:BoundField DataField="dt_fecReg" HeaderText="Registro" />
      <asp:BoundField DataField="dc_tarifa" HeaderText="Tarifa" />
      <asp:BoundField DataField="int_moneda" HeaderText="Moneda" />
      <asp:BoundField DataField="str_estatus" HeaderText="Estatus" />
      <asp:BoundField DataField="Localizador_Kiu" HeaderText="Localizador Kiu" />
    </Columns>
  </asp:GridView>
  <uc:footer ID="ctrFooterID" runat="server" />
</form>
</body>
</html>
