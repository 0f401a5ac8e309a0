<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="ctr_sidebar_rigthID.ascx.vb" Inherits="app_FuerzaVenta.ctr_sidebar_rigth" %>
<aside class="control-sidebar"></aside>
