''' <summary>
''' Empty page code-behind whose load handler does nothing, so only the markup renders.
''' </summary>
Public Class test_form
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
