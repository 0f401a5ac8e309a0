<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="confg_ruta.aspx.vb" Inherits="app_FuerzaVenta.confg_ruta" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Rutas</title>
<style>.tab-pane{display:none}.tab-pane.active{display:block}</style>
<script>function verTab(id){var t=['activity','settings'];for(var i=0;i<t.length;i++){document.getElementById(t[i]).className=(t[i]==id?'tab-pane active':'tab-pane');}return false;}</script>
</head>
<body>
<form id="form1" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Rutas</h1>
  <ul>
    <li id="li_tabRutasID" runat="server" class="active"><a href="#activity" onclick="return verTab('activity')">Rutas</a></li>
    <li id="li_tabNvaRutaID" runat="server"><a href="#settings" onclick="return verTab('settings')">Nueva ruta</a></li>
  </ul>
  <div id="activity" runat="server" class="tab-pane active">
    <asp:GridView ID="grvRutas" runat="server" AutoGenerateColumns="false" OnRowCommand="grvRutas_RowCommand">
      <Columns>
        <asp:BoundField DataField="id_ruta" HeaderText="Id" />
        <asp:BoundField DataField="str_ruta" HeaderText="Ruta" />
        <asp:BoundField DataField="str_descripcion" HeaderText="Descripción" />
        <asp:BoundField DataField="str_hora_salida" HeaderText="Salida" />
        <asp:BoundField DataField="str_hora_llegada" HeaderText="Llegada" />
        <asp:BoundField DataField="str_vuelo" HeaderText="Vuelo" />
        <asp:BoundField DataField="STR_LA" HeaderText="Línea aérea" />
        <asp:BoundField DataField="strmoneda" HeaderText="Moneda" />
        <asp:BoundField DataField="RT_ACTIVA" HeaderText="Activa" />
        <asp:BoundField DataField="dt_reg_fecha" HeaderText="Registro" />
      </Columns>
    </asp:GridView>
  </div>
  <div id="settings" runat="server" class="tab-pane">
    <p><label>Ruta (origen destino) <input type="text" id="inpRtSiglaID" runat="server" /></label></p>
    <p><label>Descripción <input type="text" id="inpRtDescrpID" runat="server" /></label></p>
    <p><label>Hora de salida <input type="text" id="inpRtHoraSdaID" runat="server" /></label>
       <label>Hora de llegada <input type="text" id="inpRtHoraLledaID" runat="server" /></label></p>
    <p><label>Vuelo <input type="text" id="inpRtVueloID" runat="server" /></label></p>
    <p><label>Línea aérea <asp:DropDownList ID="lst_laID" runat="server" /></label>
       <label>Moneda <asp:DropDownList ID="lstMoneda" runat="server">
         <asp:ListItem Value="1" Text="Bs.F" />
         <asp:ListItem Value="2" Text="USD" />
       </asp:DropDownList></label></p>
    <p><button id="btn_regRutaID" runat="server" type="submit">Registrar ruta</button></p>
    <div id="dv_errorID" runat="server" visible="false"><asp:Label ID="lbl_errorID" runat="server" /></div>
  </div>
  <div id="dv_regOkID" runat="server" visible="false"><asp:Label ID="lbl_RegOkID" runat="server" /></div>
</form>
</body>
</html>
