Option Strict On
Option Explicit On


Partial Public Class RegReserva

    '''<summary>
    '''Control frm_regRsvID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frm_regRsvID As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Control ctr_headerID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ctr_headerID As Global.app_FuerzaVenta.ctr_header

    '''<summary>
    '''Control ctr_sidebarID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ctr_sidebarID As Global.app_FuerzaVenta.ctr_sidebar

    '''<summary>
    '''Control txt_fechaID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents txt_fechaID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Control dv_infoDiasRsvID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents dv_infoDiasRsvID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control sp_DifDiaID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents sp_DifDiaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control lst_rutaID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents lst_rutaID As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Control btn_consltID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents btn_consltID As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control btn_cleanConsltID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents btn_cleanConsltID As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control dv_consultaID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents dv_consultaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control grvLstConsultaID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents grvLstConsultaID As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Control dv_cnsltVaciaID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents dv_cnsltVaciaID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control sp_errorConsltID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents sp_errorConsltID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control ctr_sidebarRigthID.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ctr_sidebarRigthID As Global.app_FuerzaVenta.ctr_sidebar_rigth
End Class
