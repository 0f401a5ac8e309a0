' Header user control that writes the session value user_nombre into two elements on each load and
' ends the session through its exit button.
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class ctr_header
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InfoHeader()
        imgUser()

    End Sub
    Public Sub InfoHeader()
        sp_userAID.InnerText = Session("user_nombre").ToString
        sp_userBID.InnerText = Session("user_nombre").ToString
    End Sub

    Private Sub btnsalirID_ServerClick(sender As Object, e As EventArgs) Handles btnsalirID.ServerClick
        ' Abandon drops all session values before the redirect to the login page.
        Session.Abandon()
        Response.Redirect("../login.aspx")
    End Sub

    Sub imgUser()
        If Session("User_CI").ToString = "10000001" Then
        End If

    End Sub
End Class
