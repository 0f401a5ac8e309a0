''' <summary>
''' Page whose load handler is empty, so it does nothing on load.
''' </summary>
Public Class dashboard
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
