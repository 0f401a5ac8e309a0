Partial Public Class ctr_header

    '''<summary>
    '''imgUserID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents imgUserID As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''sp_userAID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_userAID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_userBID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_userBID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_usercargoID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_usercargoID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''sp_useremailID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents sp_useremailID As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnsalirID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnsalirID As Global.System.Web.UI.HtmlControls.HtmlAnchor
End Class
