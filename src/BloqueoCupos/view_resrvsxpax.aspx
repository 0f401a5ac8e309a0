<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="view_resrvsxpax.aspx.vb" Inherits="app_FuerzaVenta.view_resrvsxpax" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<%@ Register Src="~/ctr_footerID.ascx" TagPrefix="uc" TagName="footer" %>
<%@ Register Src="~/ctr_sidebar_rigthID.ascx" TagPrefix="uc" TagName="sidebarRigth" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Pasajeros por reserva</title></head>
<body>
<form id="frm_VwPaxResrvID" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Pasajeros por reserva</h1>
  <p>Reserva: <span id="lbl_nroReservaID" runat="server"></span>
     Localizador: <span id="lbl_localizadorID" runat="server"></span>
     Asesor: <span id="sp_asesorID" runat="server"></span>
     Estatus: <span id="sp_rsrvaStatusID" runat="server"></span>
     Fecha: <span id="sp_fecrsrvaID" runat="server"></span></p>
  <p>Vuelo: <span id="sp_vueloID" runat="server"></span>
     Línea aérea: <span id="sp_laID" runat="server"></span>
     Ruta: <span id="sp_rutaID" runat="server"></span></p>
  <p>Cupos asignados: <span id="sp_cupoAsgndoID" runat="server"></span> <span id="lbl_cupoAsgndoID" runat="server"></span>
     Reservados: <span id="sp_cupoRsrvdoID" runat="server"></span>
     Pagados: <span id="sp_cupoPagadoID" runat="server"></span></p>
  <asp:GridView ID="grvPaxCupoID" runat="server" />
  <uc:footer ID="ctr_footerID" runat="server" />
  <uc:sidebarRigth ID="ctr_sidebarRightID" runat="server" />
</form>
</body>
</html>
