''' <summary>
''' User control with no code-behind logic; its Load handler is empty.
''' </summary>
Public Class ctr_sidebar_rigth
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
