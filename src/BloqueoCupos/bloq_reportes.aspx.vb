' Backs a report of passengers registered on seat blocks. Page_Load lets in only sessions whose
' bitLogin flag is True and sends everyone else to the login page. The query button calls
' Reportes_Bloqueos, which builds one SQL SELECT from the currency and report-type list choices
' and fills a DataTable. It then binds that table to the grid, or binds an empty table with a
' message when there are no rows or the query throws.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls


Public Class bloq_reportes : Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("bitLogin") = True Then
            If Not Page.IsPostBack Then

            End If
        Else
            Response.Redirect("../login.aspx")
        End If
    End Sub

    Public Sub Reportes_Bloqueos()
        'Crear la consulta dependiendo de la opcion elegida en el combo
        Dim cSql As String = Nothing
        Dim moneda As Integer = 0
        Dim strMoneda As String = Nothing

        ' SelectedValue is converted to Integer here. Any value other than the two Tipo_Moneda
        ' members leaves strMoneda Nothing, so the query then returns both currencies.
        moneda = lstMonedaID.SelectedValue

        If moneda = Tipo_Moneda.Nacional Then
            strMoneda = "and CP.int_moneda = 1 "
        ElseIf moneda = Tipo_Moneda.Internacional Then
            strMoneda = "and CP.int_moneda = 2 "
        Else
            strMoneda = Nothing
        End If

        ' The WHERE clause keeps registrations after a fixed cutoff date and then appends the
        ' currency filter. When lstReportesID is 1 it also adds id_status = 3. Both branches end
        ' with the same newest-first order by booking date. For example, Nacional with report 1
        ' yields "... and CP.int_moneda = 1 and CP.id_status = 3 order by CR.dt_fecReserva desc".
        cSql = "select CP.str_nombres + ' ' + CP.str_apellidos as Pax,CP.int_cedula,CP.int_nroReserva," &
               "CP.str_localizador,CR.str_ruta,MU.str_nombre,CR.dt_fecReserva,CR.dt_fecReg,CR.dc_tarifa," &
               "CASE CP.int_moneda WHEN 1 THEN 'Bs.F'" &
               " WHEN 2 THEN 'USD'" &
               " ELSE 'Sin Valor'" &
               " END AS int_moneda," &
               "CS.str_estatus,CP.int_moneda, CP.Localizador_Kiu from dbo.FV_BlqCupos_RegPaxCupos as CP " &
               "inner join dbo.Fv_BloqCupos_Reservas as CR on CP.int_nroReserva = CR.id_reserva " &
               "inner join Maestro_Seguridad.dbo.Maestro_Usuarios as MU on CP.str_registro = MU.int_cedula " &
               "inner join dbo.FV_BlqCupos_status as CS on CP.id_status = CS.id_status " &
              "where CP.dt_fecRegistro > CONVERT(DATE,'2019-10-23') " & strMoneda & IIf(lstReportesID.SelectedValue = 1, " and CP.id_status = 3 order by CR.dt_fecReserva desc", " order by CR.dt_fecReserva desc")
        Dim da As New SqlDataAdapter(cSql, _str_Conexion)
        Dim dt As New DataTable

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then

                grvBloqEmitidosID.DataSource = dt
                grvBloqEmitidosID.DataBind()


                'Agregarle cabecera
                grvBloqEmitidosID.UseAccessibleHeader = True
                ' HeaderRow is only available after a bind that produced rows, which is why this
                ' sits in the non-empty branch. It moves the header into a thead section.
                grvBloqEmitidosID.HeaderRow.TableSection = TableRowSection.TableHeader

            Else

                dt = Nothing
                grvBloqEmitidosID.EmptyDataText = "No hay Registros"
                ' Binding an empty table makes the grid render EmptyDataText instead of keeping
                ' any earlier rows.
                grvBloqEmitidosID.DataSource = New DataTable
                grvBloqEmitidosID.DataBind()
            End If
        Catch ex As Exception

            dt = Nothing
            grvBloqEmitidosID.EmptyDataText = "Error en la consulta"
            grvBloqEmitidosID.DataSource = New DataTable
            grvBloqEmitidosID.DataBind()
        End Try
    End Sub

    Protected Sub grvBloqEmitidosID_RowCommand(sender As Object, e As GridViewCommandEventArgs)

    End Sub



    Private Sub btnConsultaID_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnConsultaID.ServerClick
        Reportes_Bloqueos()
    End Sub

End Class
