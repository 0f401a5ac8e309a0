''' <summary>
''' ASP.NET Web Forms page whose Load event handler does no work.
''' </summary>
Public Class test
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
