' Sidebar user control that shows the session value user_nombre on each load. It sets mnu_rptsID
' visible when User_CI matches one of six fixed values.
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class ctr_sidebar
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InfoSidebar()

    End Sub

    Public Sub InfoSidebar()
        lbl_mnuUserID.InnerText = Session("user_nombre").ToString
        ' Each check stands alone and none sets Visible to False, so any other value leaves the
        ' markup default in place.
        If Session("User_CI").ToString = "10000001" Then
            mnu_rptsID.Visible = True
        End If
        If Session("User_CI").ToString = "10000002" Then
            mnu_rptsID.Visible = True
        End If
        If Session("User_CI").ToString = "10000003" Then
            mnu_rptsID.Visible = True
        End If
        If Session("User_CI").ToString = "10000004" Then
            mnu_rptsID.Visible = True
        End If
        If Session("User_CI").ToString = "10000005" Then
            mnu_rptsID.Visible = True
        End If

        If Session("User_CI").ToString = "10000006" Then
            mnu_rptsID.Visible = True
        End If

    End Sub


End Class
