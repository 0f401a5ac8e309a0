' Lets a logged-in user search blocked seat allotments by reservation date, by route, or by both,
' and pass one chosen row on to reserva_cupos.aspx. On the first load the route list is filled
' from active routes. Entering a date refills the list with only the routes that have allotments
' on that date, and warns when the date is fewer than four days away. The search button runs
' grvListatConsulta, which picks a query from the filters that are set, binds the grid and hides
' helper columns. RowCommand then reads the chosen row's cells by position and redirects with
' them, so the grid's column order ties these methods together.
Imports System.Data.SqlClient
Imports System.Data

Public Class RegReserva
    Inherits System.Web.UI.Page

    Dim objRequest As New request

    ''' <summary>
    ''' Requests without a true bitLogin session flag go to the login page. For logged-in users the
    ''' route list is bound only on the first request, so postbacks keep the user's selection and
    ''' any date-filtered list from view state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("bitLogin") = True Then
            If Not Page.IsPostBack Then
                ListarRutas()
            End If
        Else
            Response.Redirect("../login.aspx")

        End If
    End Sub

    ''' <summary>
    ''' Fills the route drop-down with each distinct active route name, using the name as both value
    ''' and text, then puts the prompt "Seleccione la ruta" at index 0. grvListatConsulta compares
    ''' the selected value against that exact prompt text to mean "no route chosen", so the texts
    ''' must match.
    ''' </summary>
    Sub ListarRutas()

        Dim sqlQuery As String = Nothing
        sqlQuery = "select DISTINCT str_ruta from dbo.Fv_BlqCupos_Rutas where bit_activo = 1 order by str_ruta asc "

        Dim comSql As New SqlDataAdapter(sqlQuery, _str_Conexion)
        Dim dtMuestraOrdenes As New DataTable

        Try
            ' Fill opens and closes the connection itself, so no explicit Open or Close is needed
            ' here.
            comSql.Fill(dtMuestraOrdenes)
            If dtMuestraOrdenes.Rows.Count > 0 Then

                lst_rutaID.DataSource = dtMuestraOrdenes
                lst_rutaID.DataMember = ("dbo.Fv_BlqCupos_Rutas")
                lst_rutaID.DataValueField = ("str_ruta")
                lst_rutaID.DataTextField = ("str_ruta")
                lst_rutaID.DataBind()

                lst_rutaID.Items.Insert(0, "Seleccione la ruta")

            Else
                dtMuestraOrdenes = Nothing
                ' With no active routes the list holds only "No hay datos". That value is not the
                ' prompt, so a search would treat it as a chosen route and filter on that text.
                lst_rutaID.Items.Insert(0, "No hay datos")

            End If
        Catch ex As Exception
            ' A failed query shows the generic message in the same panel the search uses for empty
            ' results.
            dv_cnsltVaciaID.Visible = True
            sp_errorConsltID.InnerText = "Hubo un error. Contacte al administrador del sistema."
        End Try
    End Sub

    ''' <summary>
    ''' Builds one of three queries from the two filters: route only, date only, or both. Each query
    ''' returns the same columns from allotments joined to airline and route, limited to active
    ''' routes and active allotments. It maps int_moneda 1 to Bs.F and 2 to US; the CASE has no
    ''' ELSE, so any other value comes back as NULL.
    ''' </summary>
    Sub grvListatConsulta()
        Dim sqlQuery As String = Nothing

        ' With an empty date and the prompt still selected, the method returns without touching
        ' the grid. An empty date with a chosen route takes the route-only branch below.
        If (txt_fechaID.Text = "" Or txt_fechaID.Text = Nothing) And lst_rutaID.SelectedValue = "Seleccione la ruta" Then
            Exit Sub
        ElseIf (txt_fechaID.Text = "" Or txt_fechaID.Text = Nothing) And lst_rutaID.SelectedValue <> "Seleccione la ruta" Then
            sqlQuery = "SELECT " & _
                    "CL.id,CL.str_localizador,LA.str_descripcion, CL.str_vuelo,CR.str_ruta,CR.str_hora_salida, CR.str_hora_llegada,CL.int_cuposRest," & _
                    "LA.id_la, CR.id_ruta,CL.dt_fecReserva,CR.dc_tarifa,CL.total_ftu,CASE CL.int_moneda WHEN '1' THEN 'Bs.F' WHEN '2' THEN 'US' END AS int_moneda " & _
                    "FROM " & _
                    "dbo.Fv_BloqCupos_CuposxLocalizador AS CL " & _
                    "INNER JOIN dbo.Fv_BlqCupos_Aerolineas AS LA ON CL.int_la = LA.id_la " & _
                    "INNER JOIN dbo.Fv_BlqCupos_Rutas AS CR ON CL.id_ruta = CR.id_ruta " & _
                    "WHERE " & _
                    "CR.str_ruta = @ruta AND CR.bit_activo = 1  AND CL.Activo= 1"
        ElseIf (txt_fechaID.Text <> "" Or txt_fechaID.Text IsNot Nothing) And lst_rutaID.SelectedValue = "Seleccione la ruta" Then
            sqlQuery = "SELECT " & _
                    "CL.id,CL.str_localizador,LA.str_descripcion, CL.str_vuelo,CR.str_ruta,CR.str_hora_salida, CR.str_hora_llegada,CL.int_cuposRest," & _
                    "LA.id_la, CR.id_ruta,CL.dt_fecReserva,CR.dc_tarifa,CL.total_ftu,CASE CL.int_moneda WHEN '1' THEN 'Bs.F' WHEN '2' THEN 'US' END AS int_moneda " & _
                    "FROM " & _
                    "dbo.Fv_BloqCupos_CuposxLocalizador AS CL " & _
                    "INNER JOIN dbo.Fv_BlqCupos_Aerolineas AS LA ON CL.int_la = LA.id_la " & _
                    "INNER JOIN dbo.Fv_BlqCupos_Rutas AS CR ON CL.id_ruta = CR.id_ruta " & _
                    "WHERE " & _
                    "CL.dt_fecReserva = @fecha AND CR.bit_activo = 1  AND CL.Activo= 1"
        Else
            sqlQuery = "SELECT " & _
                        "CL.id,CL.str_localizador,LA.str_descripcion, CL.str_vuelo,CR.str_ruta,CR.str_hora_salida, CR.str_hora_llegada,CL.int_cuposRest," & _
                        "LA.id_la, CR.id_ruta,CL.dt_fecReserva,CR.dc_tarifa,CL.total_ftu,CASE CL.int_moneda WHEN '1' THEN 'Bs.F' WHEN '2' THEN 'US' END AS int_moneda " & _
                        "FROM " & _
                        "dbo.Fv_BloqCupos_CuposxLocalizador AS CL " & _
                        "INNER JOIN dbo.Fv_BlqCupos_Aerolineas AS LA ON CL.int_la = LA.id_la " & _
                        "INNER JOIN dbo.Fv_BlqCupos_Rutas AS CR ON CL.id_ruta = CR.id_ruta " & _
                        "WHERE " & _
                        "CL.dt_fecReserva = @fecha AND CR.str_ruta = @ruta AND CR.bit_activo = 1  AND CL.Activo= 1"
        End If

        ' Parameters are added only for the filters that are set, matching the placeholders of the
        ' chosen query: @fecha when the date box has text, and @ruta when a route other than the
        ' prompt is selected.
        Dim comSql As New SqlDataAdapter(sqlQuery, _str_Conexion)
        Try
            If txt_fechaID.Text <> "" Then
                ' The date goes to SQL Server as a Date, whatever the server's date format. Text
                ' that CDate cannot parse throws here, inside the Try.
                comSql.SelectCommand.Parameters.AddWithValue("@fecha", CDate(txt_fechaID.Text))
            End If
            If lst_rutaID.SelectedValue <> "Seleccione la ruta" Then
                ' The item's text is passed, which equals its value because both were bound from
                ' str_ruta.
                comSql.SelectCommand.Parameters.AddWithValue("@ruta", lst_rutaID.SelectedItem.Text)
            End If
            Dim dtMuestraOrdenes As New DataTable

            comSql.Fill(dtMuestraOrdenes)
            If dtMuestraOrdenes.Rows.Count > 0 Then

                grvLstConsultaID.DataSource = dtMuestraOrdenes
                grvLstConsultaID.DataBind()
                ' A successful search hides the message panel that an earlier empty or failed
                ' search may have shown.
                dv_cnsltVaciaID.Visible = False

                Dim intFilas As Integer = 0
                Dim tabla As GridView
                tabla = grvLstConsultaID

                intFilas = tabla.Rows.Count

                If intFilas > 0 Then
                    For i = 0 To intFilas - 1

                        ' Columns are hidden with CSS visibility, so the cells still render and keep
                        ' their Text on postback; RowCommand reads cells 12 and 13 from these hidden
                        ' columns. Users outside the listed User_CI values don't get column 7 (the
                        ' locator) rendered at all; its cells keep their Text in view state.
                        If Session("User_CI").ToString = "10000001" Or _
                            Session("User_CI").ToString = "10000002" Or _
                            Session("User_CI").ToString = "10000003" Or _
                            Session("User_CI").ToString = "10000004" Or _
                            Session("User_CI").ToString = "10000005" Or _
                            Session("User_CI").ToString = "10000006" Or _
                            Session("User_CI").ToString = "10000007" Or _
                            Session("User_CI").ToString = "10000008" Then

                            grvLstConsultaID.Rows(i).Cells(0).Attributes.CssStyle.Add("visibility", "hidden")
                            grvLstConsultaID.Rows(i).Cells(11).Attributes.CssStyle.Add("visibility", "hidden")
                            grvLstConsultaID.Rows(i).Cells(12).Attributes.CssStyle.Add("visibility", "hidden")
                            grvLstConsultaID.Rows(i).Cells(13).Attributes.CssStyle.Add("visibility", "hidden")
                        Else
                            grvLstConsultaID.Rows(i).Cells(0).Attributes.CssStyle.Add("visibility", "hidden")
                            grvLstConsultaID.Rows(i).Cells(11).Attributes.CssStyle.Add("visibility", "hidden")
                            grvLstConsultaID.Rows(i).Cells(12).Attributes.CssStyle.Add("visibility", "hidden")
                            grvLstConsultaID.Rows(i).Cells(13).Attributes.CssStyle.Add("visibility", "hidden")
                            ' Cell 7 and its header cell are removed together, so the remaining
                            ' header cells stay aligned with the data cells.
                            grvLstConsultaID.Rows(i).Cells(7).Visible = False
                            grvLstConsultaID.HeaderRow.Cells(7).Visible = False
                        End If
                    Next
                End If
            Else
                ' An empty result does not rebind the grid, so rows from an earlier search stay
                ' bound; only the message panel changes.
                dv_cnsltVaciaID.Visible = True
                sp_errorConsltID.InnerText = "La consulta no arrojó resultados. Intente cambiar los datos de los filtros de consulta."
            End If
        Catch ex As Exception
            dv_cnsltVaciaID.Visible = True
            sp_errorConsltID.InnerText = "Hubo un error. Contacte al administrador del sistema."
        End Try

    End Sub


    ''' <summary>
    ''' Acts only on the regBloq command. CommandArgument is converted to an integer and used
    ''' directly as an index into the grid's Rows collection.
    ''' </summary>
    Protected Sub grvLstConsultaID_RowCommand(sender As Object, e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grvLstConsultaID.RowCommand
        Dim fila As Integer = 0
        Dim str_fecha As Object = Nothing
        Dim str_la As Object = Nothing
        Dim str_vuelo As Object = Nothing
        Dim str_ruta As Object = Nothing
        Dim str_HrSalida As Object = Nothing
        Dim str_HrLlegada As Object = Nothing
        Dim str_cupos As Object = Nothing
        Dim int_nla As Object = Nothing
        Dim str_rt As Object = Nothing
        Dim str_tarifa As Object = Nothing
        Dim str_localizador As Object = Nothing
        Dim int_moneda As Object = Nothing
        Dim params As String = ""
        If e.CommandName = "regBloq" Then
            fila = Convert.ToInt32(e.CommandArgument)
            ' Cell numbers follow the grid's column order, not the query's column order. An empty
            ' field comes through as "&nbsp;" rather than an empty string.
            str_localizador = grvLstConsultaID.Rows(fila).Cells(7).Text
            str_fecha = grvLstConsultaID.Rows(fila).Cells(8).Text
            str_la = grvLstConsultaID.Rows(fila).Cells(1).Text
            str_vuelo = grvLstConsultaID.Rows(fila).Cells(2).Text
            str_ruta = grvLstConsultaID.Rows(fila).Cells(3).Text
            str_HrSalida = grvLstConsultaID.Rows(fila).Cells(4).Text
            str_HrLlegada = grvLstConsultaID.Rows(fila).Cells(5).Text
            str_cupos = grvLstConsultaID.Rows(fila).Cells(6).Text
            int_nla = grvLstConsultaID.Rows(fila).Cells(12).Text
            str_rt = grvLstConsultaID.Rows(fila).Cells(13).Text
            str_tarifa = grvLstConsultaID.Rows(fila).Cells(9).Text
            int_moneda = grvLstConsultaID.Rows(fila).Cells(10).Text


            ' These keys are the contract with the page that reads this query string. Renaming one
            ' breaks that page. Each value is URL-encoded, and an empty cell goes as an empty value.
            Dim q = Function(celda As String) Server.UrlEncode(If(celda = "&nbsp;", "", celda))
            ' For example, a route cell reading A-B with an empty locator gives rt=A-B and an lc=
            ' key with nothing after it.
            params = params & "fc=" & q(str_fecha) & "&la=" & q(str_la) & "&vl=" & q(str_vuelo) & "&rt=" & q(str_ruta) & "&hs=" & q(str_HrSalida) & "&hl=" & q(str_HrLlegada) & "&cp=" & q(str_cupos) & "&lc=" & q(str_localizador) & "&nla=" & q(int_nla) & "&nr=" & q(str_rt) & "&tf=" & q(str_tarifa) & "&mn=" & q(int_moneda)


            ' Redirect ends the current response by default, so nothing after it runs in this
            ' request.
            Response.Redirect("reserva_cupos.aspx?" & params)

        End If

    End Sub

    ''' <summary>
    ''' The results panel is shown after every search, including when grvListatConsulta returns
    ''' early because no filter is set.
    ''' </summary>
    Private Sub btn_consltID_ServerClick(sender As Object, e As EventArgs) Handles btn_consltID.ServerClick
        grvListatConsulta()
        dv_consultaID.Visible = True
    End Sub
    ''' <summary>
    ''' Empties the date box and sets the route list's selected value to Nothing. The route items
    ''' themselves, including a date-filtered list, are left as they are.
    ''' </summary>
    Sub LimpiarConsulta()
        txt_fechaID.Text = Nothing
        lst_rutaID.SelectedValue = Nothing

    End Sub
    Private Sub btn_cleanConsltID_ServerClick(sender As Object, e As EventArgs) Handles btn_cleanConsltID.ServerClick
        LimpiarConsulta()

        ' Hiding the panel hides the grid's last results without rebinding it.
        dv_consultaID.Visible = False
    End Sub

    ''' <summary>
    ''' Runs on the postback raised by a change to the date box. A valid date both checks the
    ''' four-day window and rebuilds the route list from that date's allotments.
    ''' </summary>
    Private Sub txt_fechaID_TextChanged(sender As Object, e As EventArgs) Handles txt_fechaID.TextChanged

        ' Text that is not a date neither warns nor narrows the routes; the search reports it.
        If txt_fechaID.Text = "" Or txt_fechaID.Text = Nothing Or Not IsDate(txt_fechaID.Text) Then


        Else
            ' DateDiff counts calendar days from today to the chosen date. A date three days ahead
            ' gives 3, which is under 4, so the grid is emptied and the warning shown. Four days
            ' ahead gives 4, which hides the warning. Past dates give negative numbers and also
            ' warn.
            Dim DiasDiferencia As Integer = DateDiff(DateInterval.Day, Date.Today, CDate(txt_fechaID.Text))

            If DiasDiferencia < 4 Then
                grvLstConsultaID.DataSource = Nothing
                grvLstConsultaID.DataBind()
                dv_infoDiasRsvID.Visible = True
                sp_DifDiaID.InnerText = "La fecha de reserva que selecciono, es menor a la cantidad de días (4) permitidos para el cierre de la reserva."
            Else
                dv_infoDiasRsvID.Visible = False
            End If
        End If
        ' The same check repeats, so the route list is rebuilt even when the four-day warning was
        ' shown.
        If txt_fechaID.Text = "" Or txt_fechaID.Text = Nothing Or Not IsDate(txt_fechaID.Text) Then


        Else
            Dim sqlQuery As String = Nothing
            ' Unlike ListarRutas, this lists routes by their allotments on the given date, with no
            ' bit_activo or Activo condition on either table.
            sqlQuery = "SELECT DISTINCT CR.str_ruta " & _
                "FROM dbo.Fv_BloqCupos_CuposxLocalizador AS CL " & _
                "INNER JOIN dbo.Fv_BlqCupos_Rutas AS CR ON CL.id_ruta = CR.id_ruta " & _
                "WHERE CL.dt_fecReserva = @fecha ORDER BY CR.str_ruta ASC"

            Dim comSql As New SqlDataAdapter(sqlQuery, _str_Conexion)
            comSql.SelectCommand.Parameters.AddWithValue("@fecha", CDate(txt_fechaID.Text))
            Dim dtMuestraOrdenes As New DataTable

            Try
                comSql.Fill(dtMuestraOrdenes)
                If dtMuestraOrdenes.Rows.Count > 0 Then

                    ' The selection is reset before binding so the previous route choice does not
                    ' carry over into the new list.
                    lst_rutaID.DataSource = Nothing
                    lst_rutaID.SelectedValue = Nothing
                    lst_rutaID.DataSource = dtMuestraOrdenes
                    lst_rutaID.DataMember = ("dbo.Fv_BlqCupos_Rutas")
                    lst_rutaID.DataValueField = ("str_ruta")
                    lst_rutaID.DataTextField = ("str_ruta")
                    lst_rutaID.DataBind()

                    lst_rutaID.Items.Insert(0, "Seleccione la ruta")

                Else
                    dtMuestraOrdenes = Nothing
                    ' Items are cleared here because no binding happens on this path, and the old
                    ' routes would otherwise remain under the "No hay datos" entry.
                    lst_rutaID.Items.Clear()
                    lst_rutaID.Items.Insert(0, "No hay datos")

                End If
            Catch ex As Exception
                ' Only the route refresh is inside this Try. The four-day check above has already
                ' run whether or not this query fails.
                dv_cnsltVaciaID.Visible = True
                sp_errorConsltID.InnerText = "Hubo un error. Contacte al administrador del sistema."
            End Try

        End If
    End Sub

End Class
