' Report page guarded by a session flag: requests without bitLogin are sent to the login page. A
' button click runs one fixed SQL query and binds the rows to a grid. An empty result and a failed
' fill both leave the grid unbound, told apart only by the empty-data message.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class reportes
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        If Session("bitLogin") = True Then

            '///Condicion para conocer si la página se solicita por primera vez 
            If Not Page.IsPostBack Then

            End If

        Else
            Response.Redirect("../login.aspx")
        End If
    End Sub
    Public Sub GrvRptVentasDol_Consulta()
        Dim c_strConsulta As String = Nothing
        Dim SqlAdaptador As SqlDataAdapter
        Dim dtReporte As DataTable

        ' TAX is BOL14+BOL15 and NETO is BOL19-BOL14, so BOL14 100, BOL15 10 and BOL19 130 give
        ' TAX 110 and NETO 30, while FEE, FP and TRANS are the same literals on every row.
        c_strConsulta = "select BOL01,BOL03,BOL04,BOL13,(BOL14+BOL15) as TAX,'0.00' as FEE,BOL14,(BOL19-BOL14) as NETO,'CA' as FP,'TKTT' as TRANS,BOL28 from SIPRODATA.dbo.A_BOL002 where BOL01 in ('0370017042','0370017043','0370017044','0370017045','0370017046')"

        SqlAdaptador = New SqlDataAdapter(c_strConsulta, constante._str_Conexion)
        dtReporte = New DataTable()


        Try
            SqlAdaptador.Fill(dtReporte)
            If dtReporte.Rows.Count() > 0 Then
                grvRptVentaDolID.DataSource = dtReporte
                grvRptVentaDolID.DataBind()
                grvRptVentaDolID.UseAccessibleHeader = True
                ' This follows DataBind because HeaderRow exists only after binding.
                grvRptVentaDolID.HeaderRow.TableSection = TableRowSection.TableHeader

            Else
                dtReporte = Nothing
                grvRptVentaDolID.EmptyDataText = "No hay Registros"
                grvRptVentaDolID.DataSource = Nothing
                grvRptVentaDolID.DataBind()
            End If

        Catch ex As Exception
            dtReporte = Nothing
            grvRptVentaDolID.EmptyDataText = "Error en la consulta"
            grvRptVentaDolID.DataSource = Nothing
            grvRptVentaDolID.DataBind()
        End Try

    End Sub

    Protected Sub grvRptVentaDolID_RowCommand(sender As Object, e As System.Web.UI.WebControls.GridViewCommandEventArgs)

    End Sub

    Private Sub btn_ConsultaID_ServerClick(sender As Object, e As EventArgs) Handles btn_ConsultaID.ServerClick
        GrvRptVentasDol_Consulta()
    End Sub
End Class
