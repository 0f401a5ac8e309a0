Partial Public Class RsvConfig

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ctr_headerID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctr_headerID As Global.app_FuerzaVenta.ctr_header

    '''<summary>
    '''ctr_sidebarID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctr_sidebarID As Global.app_FuerzaVenta.ctr_sidebar

    '''<summary>
    '''inpLocalizadorID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents inpLocalizadorID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''inp_cuposID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents inp_cuposID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rbtn_monedaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rbtn_monedaID As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''lst_laID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lst_laID As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''inp_vueloID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents inp_vueloID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''lst_rutaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lst_rutaID As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txt_fechaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_fechaID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''inp_tarifaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents inp_tarifaID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txt_porcCmsnID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_porcCmsnID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txt_ivaTKtID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_ivaTKtID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txt_taxTktID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_taxTktID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txt_servFeeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_servFeeID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_VgncHstID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txt_VgncHstID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''lblClnt_TarifaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblClnt_TarifaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblClnt_IvaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblClnt_IvaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblClnt_TaxCmsID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblClnt_TaxCmsID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblClnt_TotalTfaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblClnt_TotalTfaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblClnt_ServFeeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblClnt_ServFeeID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblClnt_IvaServfeeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblClnt_IvaServfeeID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblClnt_TotalServFeeID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblClnt_TotalServFeeID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblClnt_TotalFactID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblClnt_TotalFactID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblProv_MontoNtID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblProv_MontoNtID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblProv_ComsnID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblProv_ComsnID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblProv_IvaComsnID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblProv_IvaComsnID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblProv_MontoBrtID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblProv_MontoBrtID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblProv_TotalPagarID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblProv_TotalPagarID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblComs_MontoFlasID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblComs_MontoFlasID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblComs_MontoQvID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblComs_MontoQvID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblComs_ProdctID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblComs_ProdctID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblComs_TotalID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblComs_TotalID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''tdTfaTkt_MntNtProvID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdTfaTkt_MntNtProvID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdTfaTkt_ComsID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdTfaTkt_ComsID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdIvaTkt_MntNtProvID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdIvaTkt_MntNtProvID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdIvaTkt_ComsID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdIvaTkt_ComsID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdTaxTkt_MntNtProvID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdTaxTkt_MntNtProvID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdTaxTkt_ComsID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdTaxTkt_ComsID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdTtlServ_MntNtProvID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdTtlServ_MntNtProvID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdTtlServ_ComsID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdTtlServ_ComsID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdTtlProv_MntNtProvID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdTtlProv_MntNtProvID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdTtlProv_ComsID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdTtlProv_ComsID As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''btn_RegGuardarID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_RegGuardarID As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''dv_errorID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dv_errorID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_errorID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_errorID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dv_regOkID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dv_regOkID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_RegOkID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_RegOkID As Global.System.Web.UI.WebControls.Label
End Class
