' Loads every row of dbo.FV_BlqCupos_RegPaxCupos into the grid grvPaxCupoID on each request,
' including postbacks. When no rows come back or the query fails, a message is shown through
' EmptyDataText instead.
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class view_resrvsxpax
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LlenarGrvPaxCupos()
    End Sub


    Sub LlenarGrvPaxCupos()
        Dim sSQL As String = Nothing
        Dim ad As SqlDataAdapter
        Dim dt As DataTable
        Dim cnn As String = _str_Conexion
        sSQL = "SELECT * FROM dbo.FV_BlqCupos_RegPaxCupos"
        ad = New SqlDataAdapter(sSQL, cnn)
        dt = New DataTable

        Try
            ' Fill opens and closes the connection it builds from the string, so any failure here
            ' goes to the Catch.
            ad.Fill(dt)
            If dt.Rows.Count > 0 Then
                grvPaxCupoID.DataSource = dt
                grvPaxCupoID.DataBind()
            Else
                ' No data source is set in this branch, so the grid binds nothing and shows its
                ' EmptyDataText.
                dt = Nothing
                grvPaxCupoID.EmptyDataText = "No hay Registros"
                grvPaxCupoID.DataBind()
            End If
        Catch ex As Exception
            ' Any exception from Fill or binding ends up as this fixed grid message.
            grvPaxCupoID.EmptyDataText = "Error en la consulta"
            grvPaxCupoID.DataBind()
        End Try

    End Sub

End Class
