Option Strict On
Option Explicit On


Partial Public Class login

    '''<summary>
    '''frm_login control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frm_loginID As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''inpcedula control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents inpcedulaID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''inppass control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents inppassID As Global.System.Web.UI.HtmlControls.HtmlInputPassword

    '''<summary>
    '''btn_login control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_loginID As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''dv_error control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dv_errorID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_error control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_errorID As Global.System.Web.UI.WebControls.Label
End Class
