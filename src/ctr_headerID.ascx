<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="ctr_headerID.ascx.vb" Inherits="app_FuerzaVenta.ctr_header" %>
<header class="main-header">
  <img id="imgUserID" runat="server" src="" alt="" />
  <span id="sp_userAID" runat="server"></span>
  <span id="sp_userBID" runat="server"></span>
  <span id="sp_usercargoID" runat="server"></span>
  <span id="sp_useremailID" runat="server"></span>
  <a id="btnsalirID" runat="server" href="#">Salir</a>
</header>
