<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="view_reservas.aspx.vb" Inherits="app_FuerzaVenta.view_reservas" %>
<%@ Register Src="~/ctr_headerID.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/ctr_sidebarID.ascx" TagPrefix="uc" TagName="sidebar" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Bloqueos - Reservas</title></head>
<body>
<form id="frm_VwReservasID" runat="server">
  <uc:header ID="ctr_headerID" runat="server" />
  <uc:sidebar ID="ctr_sidebarID" runat="server" />
  <h1>Reservas</h1>
  <p>
    <label>Consulta <asp:DropDownList ID="lstReportesID" runat="server">
      <asp:ListItem Value="1" Text="Reservas" />
      <asp:ListItem Value="2" Text="Pasajeros" />
    </asp:DropDownList></label>
    <label>Moneda <asp:DropDownList ID="lstMonedaID" runat="server">
      <asp:ListItem Value="0" Text="Todas" />
      <asp:ListItem Value="1" Text="Bs.F" />
      <asp:ListItem Value="2" Text="USD" />
    </asp:DropDownList></label>
    <button id="btnConsultaID" runat="server" type="submit">Consultar</button>
  </p>
  <asp:GridView ID="grvReservasID" runat="server" AutoGenerateColumns="false" OnRowCommand="grvReservasID_RowCommand">
    <Columns>
      <asp:BoundField DataField="id_reserva" HtmlEncode="false" HeaderText="N° Reserva" />
      <asp:BoundField DataField="str_nroLocalizador" HtmlEncode="false" HeaderText="Localizador" />
      <asp:BoundField DataField="str_nroVuelo" HtmlEncode="false" HeaderText="Vuelo" />
      <asp:BoundField DataField="str_descripcion" HtmlEncode="false" HeaderText="Aerolínea" />
      <asp:BoundField DataField="str_ruta" HtmlEncode="false" HeaderText="Ruta" />
      <asp:BoundField DataField="int_cuposAsignados" HtmlEncode="false" HeaderText="Cupos asignados" />
      <asp:BoundField DataField="int_cuposTomados" HtmlEncode="false" HeaderText="Cupos tomados" />
      <asp:BoundField DataField="int_cuposRest" HtmlEncode="false" HeaderText="Cupos restantes" />
      <asp:BoundField DataField="str_nombre" HtmlEncode="false" HeaderText="Asesor" />
      <asp:BoundField DataField="dt_fecReg" HtmlEncode="false" HeaderText="Registro" />
      <asp:BoundField DataField="dt_fecReserva" HtmlEncode="false" HeaderText="Fecha de reserva" DataFormatString="{0:dd/MM/yyyy}" />
      <asp:BoundField DataField="str_estatus" HtmlEncode="false" HeaderText="Estatus" />
      <asp:BoundField DataField="str_moneda" HtmlEncode="false" HeaderText="Moneda" />
      <asp:BoundField DataField="str_observaciones" HtmlEncode="false" HeaderText="" />
      <asp:ButtonField CommandName="editReg" Text="Ver" />
    </Columns>
  </asp:GridView>
  <asp:GridView ID="grvBloqPaxID" runat="server" AutoGenerateColumns="false" OnRowCommand="grvBloqPaxID_RowCommand">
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

  <div id="portfolioModal1" runat="server" class="portfolio-modal modal fade" style="display:none">
    <div id="dv_modaldialogID" runat="server" class="modal-dialog">
      <div id="dv_modalcontID" runat="server" class="modal-content">
        <h2>Reserva N° <span id="lbl_intReservaID" runat="server"></span></h2>
        <div id="dv_alertCuposID" runat="server" visible="false">Los cupos del localizador están agotados.</div>
        <div id="div_localizadorID" runat="server">Localizador: <span id="sp_localizadorID" runat="server"></span></div>
        <p>Asesor: <span id="sp_asesorID" runat="server"></span>
           Estatus: <span id="sp_rsrvaStatusID" runat="server"></span>
           Fecha de reserva: <span id="sp_fecrsrvaID" runat="server"></span>
           Moneda: <span id="sp_monedaID" runat="server"></span></p>
        <p>Localizador Kiu: <input type="text" id="inpLocalKiuID" runat="server" />
           <a id="lnk_editLocKiuID" runat="server" href="#">Guardar localizador Kiu</a></p>
        <p>Vuelo: <span id="sp_vueloID" runat="server"></span>
           Línea aérea: <span id="sp_laID" runat="server"></span>
           Ruta: <span id="sp_rutaID" runat="server"></span></p>
        <p>Cupos asignados: <span id="sp_cupoAsgndoID" runat="server"></span>
           Cupos tomados: <span id="sp_cuposTomdsRsrvID" runat="server"></span>
           Cupos restantes: <span id="sp_cupoRsrvdoID" runat="server"></span></p>
        <p>Tarifa: <span id="sp_valorID" runat="server"></span>
           Tarifa total: <span id="sp_tarifaTotalID" runat="server"></span></p>
        <p>Observaciones: <textarea id="txtObservacionesID" runat="server"></textarea></p>
        <asp:GridView ID="grvPaxCupoID" runat="server" AutoGenerateColumns="false" DataKeyNames="id_pax"
            OnRowCommand="grvPaxCupoID_RowCommand" OnRowDataBound="grvPaxCupoID_RowDataBound"
            OnRowEditing="grvPaxCupoID_RowEditing" OnRowUpdating="grvPaxCupoID_RowUpdating"
            OnRowCancelingEdit="grvPaxCupoID_RowCancelingEdit">
          <Columns>
            <asp:BoundField DataField="id_pax" HeaderText="ID" ReadOnly="true" />
            <asp:TemplateField HeaderText="Nombres">
              <ItemTemplate><%# Eval("str_nombres") %></ItemTemplate>
              <EditItemTemplate>
                <asp:TextBox ID="txt_EditId_paxID" runat="server" Text='<%# Eval("id_pax") %>' ReadOnly="true" />
                <asp:TextBox ID="txt_EditNombreID" runat="server" Text='<%# Eval("str_nombres") %>' />
              </EditItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Apellidos">
              <ItemTemplate><%# Eval("str_apellidos") %></ItemTemplate>
              <EditItemTemplate><asp:TextBox ID="txt_EditApellidoID" runat="server" Text='<%# Eval("str_apellidos") %>' /></EditItemTemplate>
            </asp:TemplateField>
            <asp:BoundField DataField="int_cedula" HeaderText="Cédula" ReadOnly="true" />
            <asp:TemplateField HeaderText="Teléfono">
              <ItemTemplate><%# Eval("int_telefono") %></ItemTemplate>
              <EditItemTemplate>
                <asp:TextBox ID="txt_EditCiID" runat="server" Text='<%# Eval("int_cedula") %>' />
                <asp:TextBox ID="txt_EditTlfnoID" runat="server" Text='<%# Eval("int_telefono") %>' />
              </EditItemTemplate>
            </asp:TemplateField>
            <asp:BoundField DataField="str_estatus" HeaderText="Estatus" ReadOnly="true" />
            <asp:TemplateField HeaderText="Cambiar estatus">
              <ItemTemplate>
                <asp:DropDownList ID="lstStatusCupoID" runat="server" DataSource='<%# GetCategoryNames() %>' DataTextField="str_estatus" DataValueField="id_status" />
                <asp:LinkButton ID="lnkActCupoID" runat="server" CommandName="btn_actCupo" CommandArgument='<%# Container.DataItemIndex %>' Text="Actualizar" />
              </ItemTemplate>
              <EditItemTemplate>
                <asp:DropDownList ID="drpcategory1" runat="server" />
                <asp:Label ID="drpcategory" runat="server" Text='<%# Eval("str_estatus") %>' />
              </EditItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Adjunto">
              <ItemTemplate>
                <asp:FileUpload ID="FileUpload1" runat="server" />
                <asp:Button ID="btnAdjuntarID" runat="server" CommandName="AdjuntarID" CommandArgument='<%# Container.DataItemIndex %>' Text="Adjuntar" />
              </ItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Fecha de nacimiento">
              <ItemTemplate><%# Eval("dt_fecha_nacimiento", "{0:dd/MM/yyyy}") %></ItemTemplate>
              <EditItemTemplate><asp:TextBox ID="txt_EditfecNacID" runat="server" Text='<%# Eval("dt_fecha_nacimiento", "{0:dd/MM/yyyy}") %>' /></EditItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Boleto">
              <ItemTemplate><%# Eval("str_boleto") %></ItemTemplate>
              <EditItemTemplate><asp:TextBox ID="txt_boletoID" runat="server" Text='<%# Eval("str_boleto") %>' Enabled="false" /></EditItemTemplate>
            </asp:TemplateField>
            <asp:TemplateField HeaderText="Factura">
              <ItemTemplate><%# Eval("str_noFactura") %></ItemTemplate>
              <EditItemTemplate><asp:TextBox ID="txt_facturaID" runat="server" Text='<%# Eval("str_noFactura") %>' Enabled="false" /></EditItemTemplate>
            </asp:TemplateField>
            <asp:BoundField DataField="Localizador_Kiu" HeaderText="Localizador Kiu" ReadOnly="true" />
            <asp:CommandField ShowEditButton="true" EditText="Editar" UpdateText="Guardar" CancelText="Cancelar" />
          </Columns>
        </asp:GridView>
        <div id="Div1" runat="server"><asp:Label ID="Label1" runat="server" /></div>
        <h3>Agregar pasajeros</h3>
        <asp:GridView ID="grvAdPaxID" runat="server" AutoGenerateColumns="false" ShowFooter="true" OnRowDeleting="grvAdPaxID_RowDeleting">
          <Columns>
            <asp:BoundField DataField="RowNumber" HeaderText="#" />
            <asp:TemplateField HeaderText="Nombres"><ItemTemplate><asp:TextBox ID="txtNamePaxID" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="Apellidos"><ItemTemplate><asp:TextBox ID="txtApellPaxID" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="Cédula"><ItemTemplate><asp:TextBox ID="txtDniPaxID" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:TemplateField HeaderText="Teléfono"><ItemTemplate><asp:TextBox ID="txtTlfnoPaxID" runat="server" /></ItemTemplate></asp:TemplateField>
            <asp:BoundField DataField="Col5" HeaderText="" />
            <asp:TemplateField HeaderText="Tipo">
              <ItemTemplate>
                <asp:DropDownList ID="lstTipoPaxID" runat="server">
                  <asp:ListItem Value="" Text="Tipo" />
                  <asp:ListItem Value="ADT" Text="Adulto" />
                  <asp:ListItem Value="CHD" Text="Niño" />
                  <asp:ListItem Value="INF" Text="Infante" />
                </asp:DropDownList>
              </ItemTemplate>
            </asp:TemplateField>
            <asp:CommandField ShowDeleteButton="true" DeleteText="Quitar" />
            <asp:TemplateField>
              <FooterTemplate>
                <asp:Button ID="btnAddID" runat="server" Text="Agregar fila" OnClick="btnAddID_Click" />
                <asp:Button ID="btnSaveID" runat="server" Text="Guardar pasajeros" OnClick="btnSaveID_Click" />
              </FooterTemplate>
            </asp:TemplateField>
          </Columns>
        </asp:GridView>
        <div id="Div2" runat="server"><asp:Label ID="Label2" runat="server" /></div>
        <p>
          <button id="btnClose_cuposPaxID" runat="server" type="submit">Cerrar</button>
          <button id="btn_refreshID" runat="server" type="submit">Refrescar</button>
        </p>
      </div>
    </div>
  </div>
  <div id="dv_errorID" runat="server"><asp:Label ID="lbl_errorID" runat="server" /></div>
  <div id="dv_regOkID" runat="server"><asp:Label ID="lbl_RegOkID" runat="server" /></div>

  <div id="dv_AdjPagoID" runat="server" class="portfolio-modal modal fade" style="display:none">
    <div id="dv_pagoModalID" runat="server" class="modal-dialog">
      <div id="dv_pagoModalContID" runat="server" class="modal-content">
        <h2>Datos del pago</h2>
        <p><label>Banco <asp:DropDownList ID="lst_bancoID" runat="server" /></label>
           <label>Referencia <input type="text" id="inp_refBancID" runat="server" /></label>
           <label>N° de cuenta <input type="text" id="inp_noCntaBancID" runat="server" /></label>
           <label>Compañía <asp:DropDownList ID="lst_compniaID" runat="server" /></label></p>
        <button id="btnTESTID" runat="server" type="submit">Probar</button>
      </div>
    </div>
  </div>
</form>
</body>
</html>
