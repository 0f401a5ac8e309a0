<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="ctr_footerID.ascx.vb" Inherits="app_FuerzaVenta.ctr_footer" %>
<footer class="main-footer">Sistema de Bloqueos de cupos</footer>
