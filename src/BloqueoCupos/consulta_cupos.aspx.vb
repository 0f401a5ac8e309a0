' Shows up to ten reservations as info boxes on the first authenticated request. GetData reads the
' rows. llenardiv builds one HTML box per row in a StringBuilder and adds the markup to
' PlaceHolder1 as a single Literal. A session whose bitLogin is not True goes to the login page.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class consulta_cupos
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("bitLogin") = True Then

            If Not Page.IsPostBack Then
                Call llenardiv()

            End If
        Else
            Response.Redirect("../login.aspx")
        End If
    End Sub

    Private Function GetData() As System.Data.DataTable
        Using connection As New SqlConnection(_str_Conexion)

            ' TOP(10) has no ORDER BY, so the query does not fix which ten reservations come back.
            Using command As New SqlCommand("select top(10) * from dbo.Fv_BloqCupos_Reservas")
                Using adapter As New SqlDataAdapter
                    command.Connection = connection
                    adapter.SelectCommand = command
                    Using table As New DataTable
                        adapter.Fill(table)
                        Return table
                    End Using
                End Using
            End Using
        End Using
    End Function

    Sub llenardiv()
        Dim table = GetData()

        Dim sb As New StringBuilder
        Dim cont%

        Dim row As DataRow
        cont = 0
        ' cont advances in step with the loop, so table.Rows(cont) is the same row as row. Only
        ' id_reserva is shown.
        For Each row In table.Rows

            'INICIO DE BOX INFO
            sb.Append("<div class='info-box bg-yellow'>")
            sb.Append("<span class='info-box-icon'><i class='ion ion-ios-pricetag-outline'></i></span>")
            sb.Append("<div class='info-box-content'>")
            sb.Append("<span class='info-box-text'>Reserva</span>")
            sb.Append("<span class='info-box-number'>" & table.Rows(cont)("id_reserva").ToString & "</span>")
            sb.Append("</div>")
            sb.Append("</div>")
            'FIN DE BOX INFO

            cont += 1

        Next

        PlaceHolder1.Controls.Add(New Literal With {
                                      .Text = sb.ToString
                                  })
    End Sub
End Class
