Partial Public Class view_resrvsxpax

    '''<summary>
    '''frm_VwPaxResrvID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frm_VwPaxResrvID As Global.System.Web.UI.HtmlControls.HtmlForm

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
    '''lbl_nroReservaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_nroReservaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_localizadorID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_localizadorID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_asesorID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_asesorID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_rsrvaStatusID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_rsrvaStatusID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_fecrsrvaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_fecrsrvaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_vueloID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_vueloID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_laID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_laID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_rutaID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_rutaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_cupoAsgndoID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_cupoAsgndoID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_cupoRsrvdoID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_cupoRsrvdoID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_cupoPagadoID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_cupoPagadoID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_cupoAsgndoID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_cupoAsgndoID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''grvPaxCupoID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grvPaxCupoID As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''ctr_footerID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctr_footerID As Global.app_FuerzaVenta.ctr_footer

    '''<summary>
    '''ctr_sidebarRightID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctr_sidebarRightID As Global.app_FuerzaVenta.ctr_sidebar_rigth
End Class
