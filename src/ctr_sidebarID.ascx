<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="ctr_sidebarID.ascx.vb" Inherits="app_FuerzaVenta.ctr_sidebar" %>
<aside class="main-sidebar">
  <p id="lbl_mnuUserID" runat="server"></p>
  <ul>
    <li><a runat="server" href="~/BloqueoCupos/dashboard.aspx">Inicio</a></li>
    <li><a runat="server" href="~/BloqueoCupos/RegReserva.aspx">Reservar cupos</a></li>
    <li><a runat="server" href="~/BloqueoCupos/view_reservas.aspx">Reservas</a></li>
    <li><a runat="server" href="~/BloqueoCupos/view_resrvsxpax.aspx">Pasajeros</a></li>
    <li><a runat="server" href="~/BloqueoCupos/bloqueos.aspx">Bloqueos</a></li>
    <li><a runat="server" href="~/BloqueoCupos/consulta_cupos.aspx">Consulta de cupos</a></li>
    <li><a runat="server" href="~/BloqueoCupos/confg_ruta.aspx">Rutas</a></li>
    <li><a runat="server" href="~/BloqueoCupos/RsvConfig.aspx">Cupos por localizador</a></li>
    <li><a runat="server" href="~/BloqueoCupos/archivos.aspx">Archivos</a></li>
    <li id="mnu_rptsID" runat="server" visible="false">Reportes
      <ul>
        <li><a runat="server" href="~/BloqueoCupos/bloq_reportes.aspx">Pasajeros emitidos</a></li>
        <li><a runat="server" href="~/reportes/reportes.aspx">Ventas en dólares</a></li>
      </ul>
    </li>
  </ul>
</aside>
