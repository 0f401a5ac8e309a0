Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Serves a page that lists seat-block reservations or registered passengers, and lets a user open
''' one reservation in a modal to add, edit, annul and attach files to its passengers.
''' ListarConsulta picks one of two grid fillers from lstReportesID. A row command on the
''' reservations grid copies that row's cells into the modal's spans and labels, and later saves
''' read the reservation number, locator, date and seat counts back from them. Each database write
''' runs through a SqlDataAdapter Fill and is followed by reloading the passenger grid with
''' LlenarGrvPaxCupos and the seat spans with DetalleCuposxReserva. The add-passenger grid is backed
''' by a table kept in ViewState under CurrentTable, which LlenarGrvPaxCupos resets, so reloading
''' the passenger list also discards any unsaved new rows.
''' </summary>
Public Class view_reservas
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Helper used for two things in this page: sending notification mail through EnviarCorreo and
    ''' the duplicate-registration check RegistroValidacion in btnSaveID_Click.
    ''' </summary>
    Private objRequest As New request
    ''' <summary>
    ''' Folder for uploaded attachments, read from the RutaAdjuntos app setting when the page object
    ''' is built. The passenger id is appended to it by plain concatenation, so the setting must end
    ''' in a directory separator for each passenger to get a subfolder inside it.
    ''' </summary>
    Public str_rutFileNew As String = System.Web.Configuration.WebConfigurationManager.AppSettings("RutaAdjuntos")



    ''' <summary>
    ''' Runs the first report only on the initial request; postbacks rely on the event handlers to
    ''' rebind. A missing or false bitLogin session flag sends the user back to the login page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("bitLogin") = True Then
            If Not Page.IsPostBack Then

                ' Both message panels and both grids start hidden; the filler chosen by
                ' ListarConsulta turns its own grid back on when it finds rows.
                dv_errorID.Visible = False
                dv_regOkID.Visible = False
                grvReservasID.Visible = False
                grvBloqPaxID.Visible = False

                Call ListarConsulta()
            End If
        Else
            Response.Redirect("../login.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the report selector: value 1 fills the reservations grid, value 2 the
    ''' passenger grid, and any other value leaves both hidden. The two checks are independent, so
    ''' one filler or none runs.
    ''' </summary>
    Sub ListarConsulta()

        If lstReportesID.SelectedValue = 1 Then
            Call LlenarGvReservas()
        End If

        If lstReportesID.SelectedValue = 2 Then
            Call LlenarBloqPax()
        End If

    End Sub

    ''' <summary>
    ''' Loads the reservations report into grvReservasID and hides the passenger grid so only one
    ''' report is visible. The currency list adds a filter on CL.int_moneda, users in the first id
    ''' list see every reservation while anyone else sees only those whose adviser matches their own
    ''' id, and status 6 is always excluded.
    ''' </summary>
    Sub LlenarGvReservas(Optional intTipoConsulta As Integer = 0, Optional int_Moneda As Integer = 0)
        Dim sSQL As String = Nothing
        Dim intOpt As Integer = 0
        Dim strMoneda As String = Nothing

        grvBloqPaxID.Visible = False

        If lstReportesID.SelectedValue = 1 Then
            ' SelectedValue is converted implicitly to Integer, so the currency list must hold
            ' numeric values.
            intOpt = lstMonedaID.SelectedValue

            ' strMoneda always ends in the ORDER BY, so the filter and the ordering travel
            ' together; with no currency chosen only the ordering remains, giving the newest
            ' reservation ids first.
            If intOpt = Tipo_Moneda.Nacional Then
                strMoneda = "and CL.int_moneda = 1 ORDER BY CR.id_reserva DESC"
            ElseIf intOpt = Tipo_Moneda.Internacional Then
                strMoneda = "and CL.int_moneda = 2 ORDER BY CR.id_reserva DESC"
            Else
                strMoneda = "ORDER BY CR.id_reserva DESC"
            End If

            ' Users whose session id is in this list get the query without the adviser filter; the
            ' other query adds MU.int_cedula = @ci.
            If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or Session("User_CI").ToString = "10000005" Or Session("User_CI").ToString = "10000006" Or Session("User_CI").ToString = "10000007" Or Session("User_CI").ToString = "10000008" Or Session("User_CI").ToString = "10000009" Or Session("User_CI").ToString = "10000010" Then
                ' intCuposTotalRsv reports the seats taken on the locator: when none remain it
                ' returns the assigned count, otherwise total minus remaining. For example, 10
                ' total with 3 remaining gives 7, and 0 remaining with 10 assigned gives 10.
                sSQL = "SELECT CR.id_reserva,CR.str_nroLocalizador, CR.str_nroVuelo,CA.str_descripcion,CR.str_ruta,CR.int_cuposAsignados,CR.int_cuposTomados,CL.int_cuposRest,CASE CL.int_cuposRest WHEN 0 THEN CR.int_cuposAsignados ELSE (CL.int_cupos - CL.int_cuposRest) END AS intCuposTotalRsv, CR.dt_fecReg,MU.str_nombre,CS.str_estatus,CR.dt_fecReserva, CR.int_diasRest,CASE CL.int_moneda WHEN 1 THEN 'Bs.F' WHEN 2 THEN 'USD' ELSE 'Sin Valor' END AS str_moneda, CR.str_observaciones,CL.int_moneda FROM dbo.Fv_BloqCupos_Reservas AS CR INNER JOIN Maestro_Seguridad.dbo.Maestro_Usuarios AS MU ON CR.id_asesor = MU.int_cedula INNER JOIN dbo.FV_BlqCupos_status AS CS ON CR.id_status = CS.id_status INNER JOIN dbo.Fv_BlqCupos_Aerolineas AS CA ON CR.str_aerolinea = CA.id_la INNER JOIN dbo.Fv_BloqCupos_CuposxLocalizador AS CL ON CR.str_nroLocalizador = CL.str_localizador WHERE CR.id_status <> 6 " & strMoneda
            Else
                sSQL = "SELECT CR.id_reserva,CR.str_nroLocalizador, CR.str_nroVuelo,CA.str_descripcion,CR.str_ruta,CR.int_cuposAsignados,CR.int_cuposTomados,CL.int_cuposRest,CASE CL.int_cuposRest WHEN 0 THEN CR.int_cuposAsignados ELSE (CL.int_cupos - CL.int_cuposRest) END AS intCuposTotalRsv, CR.dt_fecReg,MU.str_nombre,CS.str_estatus,CR.dt_fecReserva, CR.int_diasRest,CASE CL.int_moneda WHEN 1 THEN 'Bs.F' WHEN 2 THEN 'USD' ELSE 'Sin Valor' END AS str_moneda, CR.str_observaciones,CL.int_moneda FROM dbo.Fv_BloqCupos_Reservas AS CR INNER JOIN Maestro_Seguridad.dbo.Maestro_Usuarios AS MU ON CR.id_asesor = MU.int_cedula INNER JOIN dbo.FV_BlqCupos_status AS CS ON CR.id_status = CS.id_status INNER JOIN dbo.Fv_BlqCupos_Aerolineas AS CA ON CR.str_aerolinea = CA.id_la INNER JOIN dbo.Fv_BloqCupos_CuposxLocalizador AS CL ON CR.str_nroLocalizador = CL.str_localizador  WHERE MU.int_cedula = @ci AND CR.id_status <> 6 " & strMoneda
            End If

            ' Fill opens and closes the connection itself, so no explicit connection handling is
            ' needed around it.
            Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
            ' The @ci parameter is added for both query forms; the unfiltered query simply has no
            ' placeholder for it.
            da.SelectCommand.Parameters.AddWithValue("@ci", Session("User_CI").ToString)
            Dim dt As New DataTable()

            Try
                da.Fill(dt)

                ' HeaderRow exists only after at least one row has been bound, so the thead
                ' section is set only inside this branch; the empty branch rebinds to nothing so a
                ' previous result does not linger.
                If dt.Rows.Count > 0 Then


                    grvReservasID.DataSource = dt
                    grvReservasID.DataBind()
                    grvReservasID.UseAccessibleHeader = True
                    grvReservasID.HeaderRow.TableSection = TableRowSection.TableHeader

                    If dt.Rows.Count > 0 Then

                        For i As Integer = 0 To dt.Rows.Count - 1

                            ' Users outside this list do not get the locator column (cell 1)
                            ' rendered, header included. This check has its own id list, separate
                            ' from the one that chose the query.
                            If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or Session("User_CI").ToString = "10000011" Or Session("User_CI").ToString = "10000008" Or Session("User_CI").ToString = "10000009" Or Session("User_CI").ToString = "10000010" Then

                            Else
                                ' Not rendered at all; the cell keeps its text in view state for editReg.
                                grvReservasID.Rows(i).Cells(1).Visible = False
                                grvReservasID.HeaderRow.Cells(1).Visible = False
                            End If

                            ' Cell 13 is hidden with CSS rather than Visible=False, so its text is
                            ' still rendered and grvReservasID_RowCommand reads it back into the
                            ' observations box.
                            grvReservasID.Rows(i).Cells(13).Attributes.CssStyle.Add("visibility", "hidden")
                        Next
                    End If

                    grvReservasID.Visible = True
                Else
                    grvReservasID.DataSourceID = Nothing
                    grvReservasID.DataSource = Nothing
                    grvReservasID.DataBind()
                End If
            Catch ex As Exception
                ' On any query or binding error the grid keeps whatever state it had and only the
                ' error panel is shown.
                dv_regOkID.Visible = False
                dv_errorID.Visible = True
                lbl_errorID.Text = "Hubo un error en la consulta. Contacte al administrador del sistema."
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Loads the passenger report into grvBloqPaxID and hides the reservations grid. It joins each
    ''' registered passenger with its reservation, the registering user and the status, keeps only
    ''' registrations after a fixed cutoff date, and orders by reservation date, newest first.
    ''' </summary>
    Sub LlenarBloqPax()
        Dim sSQL As String = Nothing
        Dim intOpt As Integer = 0
        Dim strMoneda As String = Nothing

        grvReservasID.Visible = False

        intOpt = lstMonedaID.SelectedValue

        ' Unlike the reservations query, the ORDER BY is not part of strMoneda here; with no
        ' currency chosen strMoneda is Nothing and concatenates as an empty string.
        If intOpt = Tipo_Moneda.Nacional Then
            strMoneda = "and CP.int_moneda = 1 "
        ElseIf intOpt = Tipo_Moneda.Internacional Then
            strMoneda = "and CP.int_moneda = 2 "
        Else
            strMoneda = Nothing
        End If

        If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or Session("User_CI").ToString = "10000005" Or Session("User_CI").ToString = "10000006" Or Session("User_CI").ToString = "10000007" Or Session("User_CI").ToString = "10000008" Or Session("User_CI").ToString = "10000009" Or Session("User_CI").ToString = "10000010" Then         'si son Coordinadoras

            ' When the report selector is 1 the IIf also keeps only passengers with status 3;
            ' otherwise every status is listed.
            sSQL = "select CP.str_nombres + ' ' + CP.str_apellidos as Pax,CP.int_cedula,CP.int_nroReserva,CP.str_localizador,CR.str_ruta,MU.str_nombre,CR.dt_fecReserva,CR.dt_fecReg,CR.dc_tarifa,CASE CP.int_moneda WHEN 1 THEN 'Bs.F' WHEN 2 THEN 'USD' ELSE 'Sin Valor' END AS int_moneda,CS.str_estatus,CP.int_moneda, CP.Localizador_Kiu" &
            " from dbo.FV_BlqCupos_RegPaxCupos as CP" &
            " inner join dbo.Fv_BloqCupos_Reservas as CR on CP.int_nroReserva = CR.id_reserva" &
            " inner join Maestro_Seguridad.dbo.Maestro_Usuarios as MU on CP.str_registro = MU.int_cedula" &
            " inner join dbo.FV_BlqCupos_status as CS on CP.id_status = CS.id_status" &
            " where CP.dt_fecRegistro > CONVERT(DATE,'2019-10-23') " & strMoneda & IIf(lstReportesID.SelectedValue = 1, " and CP.id_status = 3 order by CR.dt_fecReserva desc", " order by CR.dt_fecReserva desc")

        Else

            ' Users outside the list see only the passengers they registered themselves, matched
            ' through CP.str_registro = @ci.
            sSQL = "select CP.str_nombres + ' ' + CP.str_apellidos as Pax,CP.int_cedula,CP.int_nroReserva,CP.str_localizador,CR.str_ruta,MU.str_nombre,CR.dt_fecReserva,CR.dt_fecReg,CR.dc_tarifa,CASE CP.int_moneda WHEN 1 THEN 'Bs.F' WHEN 2 THEN 'USD' ELSE 'Sin Valor' END AS int_moneda,CS.str_estatus,CP.int_moneda, CP.Localizador_Kiu" &
            " from dbo.FV_BlqCupos_RegPaxCupos as CP" &
            " inner join dbo.Fv_BloqCupos_Reservas as CR on CP.int_nroReserva = CR.id_reserva" &
            " inner join Maestro_Seguridad.dbo.Maestro_Usuarios as MU on CP.str_registro = MU.int_cedula" &
            " inner join dbo.FV_BlqCupos_status as CS on CP.id_status = CS.id_status" &
            " where CP.dt_fecRegistro > CONVERT(DATE,'2019-10-23') and CP.str_registro = @ci " & strMoneda &
            IIf(lstReportesID.SelectedValue = 1, " and CP.id_status = 3 order by CR.dt_fecReserva desc", " order by CR.dt_fecReserva desc")
        End If

        Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
        da.SelectCommand.Parameters.AddWithValue("@ci", Session("User_CI").ToString)
        Dim dt As New DataTable()

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                grvBloqPaxID.Visible = True

                grvBloqPaxID.DataSource = dt
                grvBloqPaxID.DataBind()
                grvBloqPaxID.UseAccessibleHeader = True
                grvBloqPaxID.HeaderRow.TableSection = TableRowSection.TableHeader

            Else
                grvBloqPaxID.DataSourceID = Nothing
                grvBloqPaxID.DataSource = Nothing
                grvBloqPaxID.DataBind()
            End If

        Catch ex As Exception
            ' A failed query leaves the grid as it was and changes only its empty-data text, which
            ' appears on the next bind that has no rows.
            dt = Nothing
            grvBloqPaxID.EmptyDataText = "Error en la consulta"
        End Try


    End Sub

    ''' <summary>
    ''' Opens a reservation in the modal. CommandArgument carries the clicked row index, and cell 0
    ''' holds the reservation id that drives the passenger list.
    ''' </summary>
    Protected Sub grvReservasID_RowCommand(sender As Object, e As GridViewCommandEventArgs)
        Dim index As Integer = 0
        Dim intNroReserva As Integer = 0

        If e.CommandName = "editReg" Then
            index = Convert.ToInt32(e.CommandArgument)
            intNroReserva = CInt(grvReservasID.Rows(index).Cells(0).Text)

            ' Loading passengers first also clears page ViewState and rebuilds the blank
            ' add-passenger row, so a newly opened reservation does not inherit rows typed for
            ' another one.
            Call LlenarGrvPaxCupos(intNroReserva)

            ' The locator span is shown only to this id list. Its text is filled either way
            ' because later updates, emails and the add-passenger validation read it.
            If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or Session("User_CI").ToString = "10000011" Or Session("User_CI").ToString = "10000008" Or Session("User_CI").ToString = "10000009" Or Session("User_CI").ToString = "10000010" Then
                sp_localizadorID.Visible = True
            Else
                sp_localizadorID.Visible = False
            End If

            ' These spans and labels are the modal's working state: saves, annulments and
            ' refreshes read the reservation number, locator, dates and seat counts back from them
            ' instead of querying again.
            lbl_intReservaID.InnerText = intNroReserva
            sp_localizadorID.InnerText = grvReservasID.Rows(index).Cells(1).Text
            sp_asesorID.InnerText = grvReservasID.Rows(index).Cells(8).Text
            sp_rsrvaStatusID.InnerText = grvReservasID.Rows(index).Cells(11).Text
            sp_fecrsrvaID.InnerText = grvReservasID.Rows(index).Cells(10).Text
            sp_vueloID.InnerText = grvReservasID.Rows(index).Cells(2).Text
            sp_laID.InnerText = grvReservasID.Rows(index).Cells(3).Text
            sp_rutaID.InnerText = grvReservasID.Rows(index).Cells(4).Text
            sp_cupoAsgndoID.InnerText = grvReservasID.Rows(index).Cells(5).Text
            sp_cupoRsrvdoID.InnerText = grvReservasID.Rows(index).Cells(7).Text
            sp_cuposTomdsRsrvID.InnerText = grvReservasID.Rows(index).Cells(6).Text
            sp_monedaID.InnerText = grvReservasID.Rows(index).Cells(12).Text
            txtObservacionesID.InnerText = grvReservasID.Rows(index).Cells(13).Text

            ' The modal is made visible from the server by giving it the open-modal classes and
            ' display:block. Closing it goes through btnClose_cuposPaxID, which reloads the page.
            portfolioModal1.Attributes.Add("class", "portfolio-modal modal fade in")
            portfolioModal1.Style.Add("display", "block")

            'Cupos están agotados
            If CInt(sp_cupoRsrvdoID.InnerText) = 0 Then
                dv_alertCuposID.Visible = True
            Else
                dv_alertCuposID.Visible = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Re-reads the taken and remaining seat counts of one reservation after a write, so that the
    ''' spans used by later saves match the database. Columns are read by position, index 5 into the
    ''' taken-seats span and index 19 of the combined row into the remaining-seats span, so changing
    ''' the column list of the reservations table shifts what both spans show.
    ''' </summary>
    Sub DetalleCuposxReserva(int_reserva As String)
        Dim sSQL As String = Nothing

        sSQL = "select cr.*, cl.int_cuposRest FROM dbo.Fv_BloqCupos_Reservas as cr inner join dbo.Fv_BloqCupos_CuposxLocalizador as cl on cr.str_nroLocalizador = cl.str_localizador where cr.id_reserva = @reserva"

        Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
        da.SelectCommand.Parameters.AddWithValue("@reserva", int_reserva)
        Dim dt As New DataTable()

        Try
            da.Fill(dt)

            ' Because of the inner join, a reservation whose locator has no row in the
            ' seats-per-locator table returns nothing and is reported the same way as a failed
            ' query.
            If dt.Rows.Count > 0 Then
                sp_cuposTomdsRsrvID.InnerText = dt.Rows(0)(5)
                sp_cupoRsrvdoID.InnerText = dt.Rows(0)(19)

                'Cupos están agotados
                If CInt(sp_cupoRsrvdoID.InnerText) = 0 Then
                    dv_alertCuposID.Visible = True
                Else
                    dv_alertCuposID.Visible = False
                End If
            Else
                dv_regOkID.Visible = False
                dv_errorID.Visible = True
                lbl_errorID.Text = "Hubo un error al consultar los cupos de la reserva."
            End If

        Catch ex As Exception
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Hubo un error al consultar los cupos de la reserva."
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the passenger list of one reservation into grvPaxCupoID, together with the fare,
    ''' total fare and Kiu locator fields above it. It clears page ViewState first, which also drops
    ''' CurrentTable, and then rebuilds the add-passenger grid with one empty row, so every caller
    ''' that refreshes the list also resets pending new rows.
    ''' </summary>
    Public Sub LlenarGrvPaxCupos(Optional intReserva As Integer = 0)
        Dim sSQL As String = Nothing
        Me.ViewState.Clear()

        grvAdPaxID.DataSource = Nothing
        grvAdPaxID.DataBind()
        FirstGridViewRow()

        ' Passengers come newest first by id_pax. The fare columns come from the joined
        ' reservation, so every row carries the same values.
        sSQL = "SELECT CP.id_pax,CP.str_nombres,CP.str_apellidos,CP.int_cedula,CP.int_telefono,CS.str_estatus,CR.dc_tarifa,CR.dc_tarifaTotal,CP.dt_fecha_nacimiento,CP.str_boleto,CP.str_noFactura,CP.int_moneda,CP.Localizador_Kiu " &
            " FROM dbo.FV_BlqCupos_RegPaxCupos AS CP" &
            " INNER JOIN dbo.FV_BlqCupos_status AS CS ON CP.id_status = CS.id_status" &
            " INNER JOIN dbo.Fv_BloqCupos_Reservas AS CR ON CR.id_reserva = CP.int_nroReserva" &
            " WHERE CP.int_nroReserva = " & intReserva & " ORDER by id_pax desc"

        Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
        Dim dt As New DataTable()


        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                Me.ViewState("Tb_PaxCupos") = dt
                grvPaxCupoID.DataSource = dt
                grvPaxCupoID.DataBind()

                ' Fare, total fare and Kiu locator are taken from the first row only. The fares
                ' repeat on every row, and lnk_editLocKiuID writes one Kiu locator to all
                ' passengers of the reservation.
                sp_tarifaTotalID.InnerText = dt.Rows(0)(7).ToString
                sp_valorID.InnerText = dt.Rows(0)(6).ToString
                inpLocalKiuID.Value = dt.Rows(0)(12).ToString

                Dim totalRows As Integer = grvPaxCupoID.Rows.Count

                If totalRows > 0 Then
                    For i As Integer = 0 To totalRows - 1

                        ' Rows whose status text is Anulado or Emitido get cells 6 and 7 hidden
                        ' with CSS visibility, which keeps the column layout but removes their
                        ' controls from view. The match is on the displayed status text, so a
                        ' renamed status would stop matching.
                        If grvPaxCupoID.Rows(i).Cells(5).Text = "Anulado" Or grvPaxCupoID.Rows(i).Cells(5).Text = "Emitido" Then
                            grvPaxCupoID.Rows(i).Cells(6).Attributes.CssStyle.Add("visibility", "hidden")
                            grvPaxCupoID.Rows(i).Cells(7).Attributes.CssStyle.Add("visibility", "hidden")
                        End If

                    Next
                End If

            Else
                ' With no passengers, the fare and Kiu fields keep their previous values, because
                ' they are set only when rows exist.
                dt = Nothing
                grvPaxCupoID.EmptyDataText = "No hay Registros"
            End If

        Catch ex As Exception
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Hubo un error en la consulta. Contacte al administrador del sistema."
        End Try

    End Sub
    ''' <summary>
    ''' While a passenger row is bound in edit mode, fills its status dropdown, selects the stored
    ''' status and locks fields according to that status and the user's emission rights. RowState is
    ''' a flag set (for example Alternate combined with Edit), so the Edit bit is tested with And
    ''' rather than with equality.
    ''' </summary>
    Protected Sub grvPaxCupoID_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs)

        If (e.Row.RowType = DataControlRowType.DataRow) Then

            If (((CInt(e.Row.RowState) And DataControlRowState.Edit) > 0)) Then

                Dim txtId_pax As TextBox = CType(e.Row.FindControl("txt_EditId_paxID"), TextBox)
                Dim txtNombre As TextBox = CType(e.Row.FindControl("txt_EditNombreID"), TextBox)
                Dim txtApellido As TextBox = CType(e.Row.FindControl("txt_EditApellidoID"), TextBox)
                Dim txtCI As TextBox = CType(e.Row.FindControl("txt_EditCiID"), TextBox)
                Dim txtTlfno As TextBox = CType(e.Row.FindControl("txt_EditTlfnoID"), TextBox)
                Dim txtFecNac As TextBox = CType(e.Row.FindControl("txt_EditfecNacID"), TextBox)
                Dim Drp As DropDownList = CType(e.Row.FindControl("drpcategory1"), DropDownList)
                Dim Lbl As Label = CType(e.Row.FindControl("drpcategory"), Label)
                Dim txt_boleto As TextBox = CType(e.Row.FindControl("txt_boletoID"), TextBox)
                Dim txt_factura As TextBox = CType(e.Row.FindControl("txt_facturaID"), TextBox)

                Dim bitEmision As Boolean = False

                Dim sSQL As String = Nothing

                ' AsesorEmision runs a query for each row bound in edit mode. Users listed as
                ' emission advisers get statuses 1, 2, 3, 4, 7, 8 and 9, and everyone else only 1,
                ' 2 and 4.
                If AsesorEmision() = True Then
                    bitEmision = True
                    sSQL = "select id_status, str_estatus from dbo.FV_BlqCupos_status where id_status in (1,2,3,4,7,8,9)"
                Else
                    sSQL = "select id_status, str_estatus from dbo.FV_BlqCupos_status where id_status in (1,2,4)"
                End If

                Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
                Dim dt As New DataTable()

                Try
                    da.Fill(dt)

                    If dt.Rows.Count > 0 Then

                        ' The list is rebound from the status table for each edited row, showing
                        ' str_estatus with id_status as the value, so the selection below has to
                        ' be one of these ids.
                        Drp.DataSource = dt
                        Drp.DataTextField = "str_estatus"
                        Drp.DataValueField = "id_status"
                        Drp.DataBind()

                        '---Seleccions el Status Guardado---
                        Dim rowView As System.Data.DataRowView = TryCast(e.Row.DataItem, System.Data.DataRowView)
                        ' The stored status arrives as text in the row's data item and is mapped
                        ' to the Status_Pax value used as the dropdown value. Text that matches
                        ' none of the listed names falls to the Sin Estatus branch.
                        Dim strStatus As String = rowView("str_estatus").ToString

                        If strStatus = "Reservado" Then
                            Drp.SelectedValue = Status_Pax.Reservado
                        ElseIf strStatus = "Pagado" Then
                            Drp.SelectedValue = Status_Pax.Pagado
                        ElseIf strStatus = "Emitido" Then
                            Drp.SelectedValue = Status_Pax.Emitido
                        ElseIf strStatus = "Anulado" Then
                            Drp.SelectedValue = Status_Pax.Anulado
                        ElseIf strStatus = "Emitido(Sin Confirmar Pago)" Then
                            Drp.SelectedValue = Status_Pax.Emitido_Sin_Confirmar_Pago
                        ElseIf strStatus = "Emitido(Pago Confirmado)" Then
                            Drp.SelectedValue = Status_Pax.Emitido_Pago_Confirmado
                        ElseIf strStatus = "Facturado" Then
                            Drp.SelectedValue = Status_Pax.Facturado
                        Else
                            Drp.Text = "Sin Estatus"
                        End If

                        ' Emitido and Anulado rows keep their status and personal data read-only.
                        ' The ticket and invoice boxes are handled separately below and are
                        ' enabled only for emission advisers.
                        If rowView("str_estatus").ToString = "Emitido" Or rowView("str_estatus").ToString = "Anulado" Then
                            Drp.Enabled = False

                            txtNombre.Enabled = False
                            txtApellido.Enabled = False
                            txtId_pax.Enabled = False
                            txtCI.Enabled = False
                            txtTlfno.Enabled = False
                            txtFecNac.Enabled = False
                        End If

                        ' This step only ever enables the ticket and invoice boxes; whether they
                        ' start disabled depends on the row template.
                        If bitEmision = True Then
                            txt_boleto.Enabled = True
                            txt_factura.Enabled = True
                        End If


                    End If
                Catch ex As Exception
                    dv_regOkID.Visible = False
                    dv_errorID.Visible = True
                    lbl_errorID.Text = "Hubo un error en la consulta. Contacte al administrador del sistema."
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the statuses whose int_tipo is not 2 as a one-table DataSet named
    ''' FV_BlqCupos_status. Unlike the other queries here it has no Try, so a database error reaches
    ''' the caller.
    ''' </summary>
    Public Function GetCategoryNames() As DataSet

        Dim da As New SqlDataAdapter("select id_status,str_estatus from dbo.FV_BlqCupos_status where int_tipo <> 2", _str_Conexion)


        Dim ds As DataSet = New DataSet()
        da.Fill(ds, "FV_BlqCupos_status")
        Return ds

    End Function

    ''' <summary>
    ''' Handles two passenger-row commands. btn_actCupo saves the status chosen in the row's
    ''' lstStatusCupoID list and, when that status is Anulado, gives the seat back to the locator.
    ''' AdjuntarID stores an uploaded file in the passenger's own attachment folder.
    ''' </summary>
    Protected Sub grvPaxCupoID_RowCommand(sender As Object, e As GridViewCommandEventArgs)
        Dim index As Integer = 0
        Dim intIdPax As Integer = 0
        Dim intCedula As Integer = 0
        Dim bitEstatus As Boolean = False
        Dim strEstatus As String = Nothing 'Str Nuevo status que se le asignó al cupo

        If e.CommandName = "btn_actCupo" Then
            index = Convert.ToInt32(e.CommandArgument)

            intIdPax = CInt(grvPaxCupoID.Rows(index).Cells(0).Text)
            intCedula = CInt(grvPaxCupoID.Rows(index).Cells(3).Text)
            strEstatus = grvPaxCupoID.Rows(index).Cells(11).Text

            Dim Drp As DropDownList = CType(grvPaxCupoID.Rows(index).Cells(6).FindControl("lstStatusCupoID"), DropDownList)
            Dim sSQL As String = Nothing

            If Drp.SelectedValue = CStr(Status_Pax.Anulado) Then
                bitEstatus = True
            End If

            'Cambiar status del cupo en la validación del registro
            sSQL = "UPDATE dbo.FV_BlqCupos_RegPaxCupos SET id_status = @status" & " WHERE id_pax = " & intIdPax & " UPDATE dbo.FV_BlqCupos_RegPaxCupos_BK SET id_status = @status" & " WHERE id_pax = " & intIdPax

            ' Fill is used here only to run the update batch. No rows come back, so dt stays empty
            ' and only an exception signals failure.
            Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
            da.SelectCommand.Parameters.AddWithValue("@status", Drp.SelectedValue)
            Dim dt As New DataTable()

            Try
                da.Fill(dt)

                ' Annulling frees one seat: taken seats on the reservation drop by one and
                ' remaining seats on the locator rise by one, both starting from the values
                ' currently in the modal spans. For example, taken 5 and remaining 2 become 4 and
                ' 3.
                If bitEstatus = True Then
                    Dim int_cuposRsrv As Integer = CInt(sp_cuposTomdsRsrvID.InnerText)
                    Dim int_cuposRest As Integer = CInt(sp_cupoRsrvdoID.InnerText) + 1 'El cupo se restaura al empastre
                    Dim intReserva As Integer = CInt(lbl_intReservaID.InnerText)

                    int_cuposRsrv = int_cuposRsrv - 1 'Se elimina el cupo

                    Dim strQuery_Rsrv As String = Nothing

                    ' Taken seats are written as a quoted literal. The locator is passed through
                    ' @localizador and comes from the span filled when the reservation was opened.
                    strQuery_Rsrv = "UPDATE dbo.Fv_BloqCupos_Reservas SET int_cuposTomados = '" & int_cuposRsrv & "' WHERE id_reserva = " & intReserva & " UPDATE dbo.Fv_BloqCupos_CuposxLocalizador SET int_cuposRest = " & int_cuposRest & " WHERE str_localizador = @localizador"

                    Dim da_rsrva As New SqlDataAdapter(strQuery_Rsrv, _str_Conexion)
                    da_rsrva.SelectCommand.Parameters.AddWithValue("@localizador", sp_localizadorID.InnerText)
                    Dim dt_rsrv As New DataTable()

                    Try
                        da_rsrva.Fill(dt_rsrv)

                    Catch ex As Exception
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "Hubo un error al actualizar los cupos de la reserva."
                    End Try

                End If

                ' The grid is cleared before reloading, and DetalleCuposxReserva then refreshes
                ' the spans so the next annulment starts from the stored counts.
                grvPaxCupoID.DataSource = Nothing
                grvPaxCupoID.DataBind()

                Call LlenarGrvPaxCupos(CInt(lbl_intReservaID.InnerText)) 'LLena grilla PaxCupos
                Call DetalleCuposxReserva(CInt(lbl_intReservaID.InnerText))

                Dim strCorreosAVE As String = "coordinacion1@empresa.example;coordinacion2@empresa.example"

                ' Only the users in this list get the locator in the notification body; sender,
                ' recipients and subject are the same in both calls.
                If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or Session("User_CI").ToString = "10000011" Or Session("User_CI").ToString = "10000008" Or Session("User_CI").ToString = "10000009" Or Session("User_CI").ToString = "10000010" Then
                    objRequest.EnviarCorreo(Session("user_correo").ToString, "<html><body>Actualización de Cupo<br/><br/>ID Registro: " & intIdPax.ToString & "<br/>Nombre Asesor: " & Session("user_nombre").ToString & "<br/>Localizador: " & sp_localizadorID.InnerText & "<br/>N° Reserva: " & lbl_intReservaID.InnerText & "<br/>DNI Pasajero: " & intCedula & "<br/>Fecha Reserva: " & sp_fecrsrvaID.InnerText & "</body></html>", "tecnologia@empresa.example", strCorreosAVE, "Sistema de Reservas de cupos - Actualización en los cupos de una reserva")
                Else
                    objRequest.EnviarCorreo(Session("user_correo").ToString, "<html><body>Actualización de Cupo<br/><br/>ID Registro: " & intIdPax.ToString & "<br/>Nombre Asesor: " & Session("user_nombre").ToString & "<br/>N° Reserva: " & lbl_intReservaID.InnerText & "<br/>DNI Pasajero: " & intCedula & "<br/>Fecha Reserva: " & sp_fecrsrvaID.InnerText & "</body></html>", "tecnologia@empresa.example", strCorreosAVE, "Sistema de Reservas de cupos - Actualización en los cupos de una reserva")
                End If

            Catch ex As Exception
                dv_regOkID.Visible = False
                dv_errorID.Visible = True
                lbl_errorID.Text = "Hubo un error al actualizar el estatus del cupo. Contacte al administrador del sistema."
            End Try
        ElseIf e.CommandName = "AdjuntarID" Then
            ' The row index comes from the command argument, and the passenger id comes from the
            ' grid's DataKeys rather than from a cell.
            Dim index2 As Integer = Int32.Parse(e.CommandArgument.ToString().Trim())
            Dim id_pax As String
            id_pax = grvPaxCupoID.DataKeys(index2).Values("id_pax").ToString().Trim()

            Dim Upload As FileUpload
            Dim Stream As System.IO.Stream
            Dim Len As Integer
            Dim Input() As [Byte]
            Upload = grvPaxCupoID.Rows(index2).FindControl("FileUpload1")

            ' The whole posted stream is read first. With no file, ContentLength is 0, Input
            ' becomes an empty array and nothing is read.
            Stream = Upload.PostedFile.InputStream
            Len = Upload.PostedFile.ContentLength
            ReDim Input(Len - 1)
            Stream.Read(Input, 0, Len)


            Dim extension As String = IO.Path.GetExtension(Upload.PostedFile.FileName)
            Dim fullpath As String = Nothing

            ' The base folder must already exist; only the per-passenger subfolder is created
            ' here.
            If My.Computer.FileSystem.DirectoryExists(str_rutFileNew) Then
                If Upload.HasFile Then
                    Try
                        fullpath = str_rutFileNew & id_pax

                        ' The destination is rebuilt from the bare file name and normalised with
                        ' GetFullPath. The upload is refused unless the name is non-empty and the
                        ' full destination lies strictly inside the passenger folder, compared
                        ' case-insensitively. For example, folder base\15\ with name factura.pdf
                        ' gives base\15\factura.pdf, which passes.
                        Dim strNombreArchivo As String = IO.Path.GetFileName(Upload.FileName)
                        Dim strCarpeta As String = IO.Path.GetFullPath(fullpath).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
                        Dim strDestino As String = IO.Path.GetFullPath(IO.Path.Combine(strCarpeta, strNombreArchivo))

                        If String.IsNullOrEmpty(strNombreArchivo) OrElse Not strDestino.StartsWith(strCarpeta, StringComparison.OrdinalIgnoreCase) OrElse strDestino.Length <= strCarpeta.Length Then
                            dv_regOkID.Visible = False
                            dv_errorID.Visible = True
                            lbl_errorID.Text = "Nombre de archivo no válido."
                            Return
                        End If

                        If Not My.Computer.FileSystem.DirectoryExists(str_rutFileNew & id_pax) Then
                            My.Computer.FileSystem.CreateDirectory(fullpath)
                        End If

                        Upload.PostedFile.SaveAs(strDestino)

                        dv_errorID.Visible = False
                        dv_regOkID.Visible = True
                        lbl_RegOkID.Text = "Archivo adjuntado correctamente."

                    Catch Ex As Exception
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "Error. : " & Ex.ToString()

                    End Try
                Else
                    dv_regOkID.Visible = False
                    dv_errorID.Visible = True
                    lbl_errorID.Text = "No se ha seleccionado un archivo."
                End If
            Else
                dv_regOkID.Visible = False
                dv_errorID.Visible = True
                lbl_errorID.Text = "No existe el directorio."
            End If
        End If


    End Sub

    ''' <summary>
    ''' Reloading the page from scratch closes the modal, since the modal is opened only by classes
    ''' set on the server, and all the modal state held in spans is dropped with it.
    ''' </summary>
    Private Sub btnClose_cuposPaxID_ServerClick(sender As Object, e As EventArgs) Handles btnClose_cuposPaxID.ServerClick
        Response.Redirect("view_reservas.aspx")
    End Sub

    ''' <summary>
    ''' Seeds the add-passenger grid with one blank row numbered 1 and saves the backing table in
    ''' ViewState as CurrentTable. RowNumber and Col1 to Col6 are the names that AddNewRow,
    ''' SetRowData and SetPreviousData index by; Col1 to Col4 and Col6 hold the name, surname, DNI,
    ''' phone and passenger-type values.
    ''' </summary>
    Private Sub FirstGridViewRow()
        Dim dt As New DataTable
        Dim dr As DataRow = Nothing
        dt.Columns.Add(New DataColumn("RowNumber", GetType(String)))
        dt.Columns.Add(New DataColumn("Col1", GetType(String)))
        dt.Columns.Add(New DataColumn("Col2", GetType(String)))
        dt.Columns.Add(New DataColumn("Col3", GetType(String)))
        dt.Columns.Add(New DataColumn("Col4", GetType(String)))
        dt.Columns.Add(New DataColumn("Col5", GetType(String)))
        dt.Columns.Add(New DataColumn("Col6", GetType(String)))

        dr = dt.NewRow()
        dr("RowNumber") = 1
        dr("Col1") = String.Empty
        dr("Col2") = String.Empty
        dr("Col3") = String.Empty
        dr("Col4") = String.Empty
        dr("Col5") = String.Empty
        dr("Col6") = String.Empty

        dt.Rows.Add(dr)

        'Store the DataTable in ViewState
        ViewState("CurrentTable") = dt

        grvAdPaxID.DataSource = dt
        grvAdPaxID.DataBind()

    End Sub

    ''' <summary>
    ''' Adds one blank row to the add-passenger grid without losing typed input. It first copies
    ''' each rendered row's textboxes and dropdown into the matching CurrentTable row, because
    ''' posted values live only in the controls, then appends a row, rebinds, and lets
    ''' SetPreviousData write the saved values back into the recreated controls. With two rows, the
    ''' loop copies rows 0 and 1 and the new row gets RowNumber 3.
    ''' </summary>
    Private Sub AddNewRow()
        dv_regOkID.Visible = False
        dv_errorID.Visible = False

        Dim rowIndex As Integer = 0
        If ViewState("CurrentTable") IsNot Nothing Then
            Dim dtCurrentTable As DataTable = DirectCast(ViewState("CurrentTable"), DataTable)
            Dim drCurrentRow As DataRow = Nothing
            If dtCurrentTable.Rows.Count > 0 Then
                ' Grid row rowIndex and table row i - 1 stay aligned because the grid was last
                ' bound from this same table.
                For i As Integer = 1 To dtCurrentTable.Rows.Count
                    Dim txtName As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(1).FindControl("txtNamePaxID"), TextBox)
                    Dim txtSurname As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(2).FindControl("txtApellPaxID"), TextBox)
                    Dim txtDni As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(3).FindControl("txtDniPaxID"), TextBox)
                    Dim txtTlfno As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                    Dim drpLstCategory As DropDownList = CType(grvAdPaxID.Rows(rowIndex).Cells(6).FindControl("lstTipoPaxID"), DropDownList)

                    ' A new row object is created on each pass, but only the one from the last
                    ' pass is added, so its number comes from the final count.
                    drCurrentRow = dtCurrentTable.NewRow()
                    drCurrentRow("RowNumber") = i + 1

                    dtCurrentTable.Rows(i - 1)("Col1") = txtName.Text
                    dtCurrentTable.Rows(i - 1)("Col2") = txtSurname.Text
                    dtCurrentTable.Rows(i - 1)("Col3") = txtDni.Text
                    dtCurrentTable.Rows(i - 1)("Col4") = txtTlfno.Text
                    dtCurrentTable.Rows(i - 1)("Col6") = drpLstCategory.SelectedValue

                    rowIndex += 1
                Next
                dtCurrentTable.Rows.Add(drCurrentRow)
                ViewState("CurrentTable") = dtCurrentTable

                grvAdPaxID.DataSource = dtCurrentTable
                grvAdPaxID.DataBind()
            End If
        Else
            ' Without CurrentTable nothing is added, and the notice is written straight into the
            ' response stream ahead of the page markup.
            Response.Write("Lista Vacía")
        End If

        SetPreviousData()
    End Sub

    ''' <summary>
    ''' Copies CurrentTable back into the grid's controls after a DataBind. Table row i fills grid
    ''' row i, so the grid is expected to have at least as many rows as the table.
    ''' </summary>
    Private Sub SetPreviousData()
        Dim rowIndex As Integer = 0
        If ViewState("CurrentTable") IsNot Nothing Then
            Dim dt As DataTable = DirectCast(ViewState("CurrentTable"), DataTable)
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1

                    Dim txtName As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(1).FindControl("txtNamePaxID"), TextBox)
                    Dim txtSurname As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(2).FindControl("txtApellPaxID"), TextBox)
                    Dim txtDni As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(3).FindControl("txtDniPaxID"), TextBox)
                    Dim txtTlfno As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                    Dim drpLstCategory As DropDownList = CType(grvAdPaxID.Rows(rowIndex).Cells(6).FindControl("lstTipoPaxID"), DropDownList)

                    txtName.Text = dt.Rows(i)("Col1").ToString()
                    txtSurname.Text = dt.Rows(i)("Col2").ToString()
                    txtDni.Text = dt.Rows(i)("Col3").ToString()
                    txtTlfno.Text = dt.Rows(i)("Col4").ToString()

                    drpLstCategory.SelectedValue = dt.Rows(i)("Col6").ToString()

                    rowIndex += 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Performs the same copy of typed values into CurrentTable as AddNewRow but adds no row, so
    ''' that a delete can work on the current input.
    ''' </summary>
    Private Sub SetRowData()
        Dim rowIndex As Integer = 0
        If ViewState("CurrentTable") IsNot Nothing Then
            Dim dtCurrentTable As DataTable = DirectCast(ViewState("CurrentTable"), DataTable)
            Dim drCurrentRow As DataRow = Nothing
            If dtCurrentTable.Rows.Count > 0 Then
                For i As Integer = 1 To dtCurrentTable.Rows.Count

                    Dim txtName As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(1).FindControl("txtNamePaxID"), TextBox)
                    Dim txtSurname As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(2).FindControl("txtApellPaxID"), TextBox)
                    Dim txtDni As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(3).FindControl("txtDniPaxID"), TextBox)
                    Dim txtTlfno As TextBox = CType(grvAdPaxID.Rows(rowIndex).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                    Dim drpLstCategory As DropDownList = CType(grvAdPaxID.Rows(rowIndex).Cells(6).FindControl("lstTipoPaxID"), DropDownList)

                    drCurrentRow = dtCurrentTable.NewRow()
                    drCurrentRow("RowNumber") = i + 1

                    dtCurrentTable.Rows(i - 1)("Col1") = txtName.Text
                    dtCurrentTable.Rows(i - 1)("Col2") = txtSurname.Text
                    dtCurrentTable.Rows(i - 1)("Col3") = txtDni.Text
                    dtCurrentTable.Rows(i - 1)("Col4") = txtTlfno.Text
                    dtCurrentTable.Rows(i - 1)("Col6") = drpLstCategory.SelectedValue

                    rowIndex += 1
                Next
                ViewState("CurrentTable") = dtCurrentTable

            End If
        Else
            Response.Write("Lista Vacía")
        End If
    End Sub


    Protected Sub btnAddID_Click(sender As Object, e As EventArgs)
        AddNewRow()
    End Sub

    ''' <summary>
    ''' Saves every row of the add-passenger grid as a new passenger with status 1 on the open
    ''' reservation. It first refuses more rows than the value in sp_cupoAsgndoID minus the value in
    ''' sp_cupoRsrvdoID; for example, 10 and 7 allow 3 rows, so a fourth row is refused before
    ''' anything is written.
    ''' </summary>
    Protected Sub btnSaveID_Click(sender As Object, e As EventArgs)
        Dim bitAddReg As Boolean = False
        dv_regOkID.Visible = False
        dv_errorID.Visible = False

        Dim intCont As Integer = 0
        Dim intFila As Integer = 0

        If Not ViewState("CurrentTable") Is Nothing Then
            Dim dtCurrentTable As DataTable = DirectCast(ViewState("CurrentTable"), DataTable)
            Dim drCurrentRow As DataRow = Nothing
            Dim intTotRows As Integer = 0

            If dtCurrentTable.Rows.Count > 0 Then
                intTotRows = CInt(sp_cupoAsgndoID.InnerText) - CInt(sp_cupoRsrvdoID.InnerText)

                If dtCurrentTable.Rows.Count > intTotRows Then
                    dv_regOkID.Visible = False
                    dv_errorID.Visible = True
                    lbl_errorID.Text = "La cantidad de pasajeros no puede ser mayor a la cantidad de cupos asigandos."
                    Return
                End If


                ' Validation runs row by row inside the same loop as the inserts, so a rejected
                ' row stops the save after the earlier rows are already stored.
                For i As Integer = 1 To dtCurrentTable.Rows.Count
                    Dim txtName As TextBox = CType(grvAdPaxID.Rows(intCont).Cells(1).FindControl("txtNamePaxID"), TextBox)
                    Dim txtSurname As TextBox = CType(grvAdPaxID.Rows(intCont).Cells(2).FindControl("txtApellPaxID"), TextBox)
                    Dim txtDni As TextBox = CType(grvAdPaxID.Rows(intCont).Cells(3).FindControl("txtDniPaxID"), TextBox)
                    Dim txtTlfno As TextBox = CType(grvAdPaxID.Rows(intCont).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                    Dim drpLstCategory As DropDownList = CType(grvAdPaxID.Rows(intCont).Cells(6).FindControl("lstTipoPaxID"), DropDownList)


                    '---Validaciones----

                    If txtName.Text = "" Or txtName.Text = Nothing Then
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "Debe llenar el nombre del pasajero. Fila: " & i
                        Return
                    End If

                    If txtSurname.Text = "" Or txtSurname.Text = Nothing Then
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "Debe llenar el apellido del pasajero. Fila: " & i
                        Return
                    End If

                    If txtDni.Text = "" Or txtDni.Text = Nothing Or Not IsNumeric(txtDni.Text) Then
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "Debe llenar el DNI del pasajero. Fila: " & i
                        Return
                    End If

                    If txtTlfno.Text = "" Or txtTlfno.Text = Nothing Then
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "Debe llenar el teléfono del pasajero. Fila: " & i
                        Return
                    End If

                    ' RegistroValidacion receives the locator, the DNI as Integer, the reservation
                    ' date parsed from its span and the value 3. A result of -1 is treated as the
                    ' DNI already being registered for that date.
                    If objRequest.RegistroValidacion(Nothing, sp_localizadorID.InnerText, CInt(txtDni.Text), CDate(sp_fecrsrvaID.InnerText), 3) = -1 Then
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "La cédula ya se encuentra registrada en otra reserva para la misma fecha. Fila: " & i
                        Return
                    End If

                    '----Validaciones----

                    'COMENZAMOS A CREAR NUESTRA QUERY
                    Dim sSQL As String = Nothing

                    ' Each batch inserts one passenger and sets the reservation's taken seats to
                    ' the starting count from the span plus the loop counter. Adding three
                    ' passengers to a reservation with 2 taken writes 3, 4 and 5, ending at 5 even
                    ' though the span is not reread during the loop.
                    sSQL = "INSERT INTO dbo.FV_BlqCupos_RegPaxCupos(int_nroReserva,str_apellidos,str_nombres,int_cedula,int_telefono,id_status,dt_fecRegistro,str_registro) VALUES(" & "'" & CInt(lbl_intReservaID.InnerText) & "',@apellidos,@nombres,@cedula,@telefono,'1',@fecRegistro,@registro)" _
                    & "  update dbo.Fv_BloqCupos_Reservas set int_cuposTomados = " & CInt(sp_cuposTomdsRsrvID.InnerText) + i & " where id_reserva = " & CInt(lbl_intReservaID.InnerText)

                    'Insertar pasajeros con estatus Reservado
                    Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
                    da.SelectCommand.Parameters.AddWithValue("@apellidos", txtSurname.Text)
                    da.SelectCommand.Parameters.AddWithValue("@nombres", txtName.Text)
                    da.SelectCommand.Parameters.AddWithValue("@cedula", txtDni.Text)
                    da.SelectCommand.Parameters.AddWithValue("@telefono", txtTlfno.Text)
                    da.SelectCommand.Parameters.AddWithValue("@fecRegistro", Today.Date)
                    da.SelectCommand.Parameters.AddWithValue("@registro", Session("User_CI").ToString)
                    Dim dt As New DataTable()

                    'Actualizar cupos tomados
                    Try
                        da.Fill(dt)
                        bitAddReg = False
                    Catch ex As Exception
                        dv_errorID.Visible = True
                        dv_regOkID.Visible = False
                        lbl_errorID.Text = "Hubo un error agregando los cupos. Verifique si todos los cupos fueron agregados y contacte al administrador del sistema"
                        Return
                    End Try

                    intCont += 1
                Next

                ' Reloading the passenger list also resets the add-passenger grid to a single
                ' blank row, and DetalleCuposxReserva updates the seat spans used by the next
                ' save's limit check.
                LlenarGrvPaxCupos(CInt(lbl_intReservaID.InnerText)) 'LLena grilla PaxCupos
                Call DetalleCuposxReserva(CInt(lbl_intReservaID.InnerText))

                Dim strCorreosAVE As String = "coordinacion1@empresa.example;coordinacion2@empresa.example"

                ' As with the other notifications, only the listed users get the locator in the
                ' mail body.
                If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or Session("User_CI").ToString = "10000011" Or Session("User_CI").ToString = "10000008" Or Session("User_CI").ToString = "10000009" Or Session("User_CI").ToString = "10000010" Then
                    objRequest.EnviarCorreo(Session("user_correo").ToString, "<html><body>Se agregaron pasajeros a Reserva<br/><br/>Nombre Asesor: " & Session("user_nombre").ToString & "<br/>Localizador: " & sp_localizadorID.InnerText & "<br/>N° Reserva: " & lbl_intReservaID.InnerText & "<br/>Fecha Reserva: " & sp_fecrsrvaID.InnerText & "</body></html>", "tecnologia@empresa.example", strCorreosAVE, "Sistema de Reservas de cupos - Actualización en los cupos de una reserva")
                Else
                    objRequest.EnviarCorreo(Session("user_correo").ToString, "<html><body>Se agregaron pasajeros a Reserva<br/><br/>Nombre Asesor: " & Session("user_nombre").ToString & "<br/>N° Reserva: " & lbl_intReservaID.InnerText & "<br/>Fecha Reserva: " & sp_fecrsrvaID.InnerText & "</body></html>", "tecnologia@empresa.example", strCorreosAVE, "Sistema de Reservas de cupos - Actualización en los cupos de una reserva")
                End If

                dv_errorID.Visible = False
                dv_regOkID.Visible = True
                lbl_RegOkID.Text = "Los cupos fueron agregados correctamente."

            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes one input row of the add-passenger grid. SetRowData first captures what was typed,
    ''' and the row at the deleted index is removed only while more than one remains, so the grid
    ''' never drops below one row. The remaining rows are renumbered from 1 in cell 0 and their
    ''' values restored.
    ''' </summary>
    Protected Sub grvAdPaxID_RowDeleting(sender As Object, e As GridViewDeleteEventArgs)
        dv_regOkID.Visible = False
        dv_errorID.Visible = False

        SetRowData()

        If ViewState("CurrentTable") IsNot Nothing Then
            Dim dtCurrentTable As DataTable = DirectCast(ViewState("CurrentTable"), DataTable)
            Dim drCurrentRow As DataRow = Nothing
            Dim rowIndex As Integer = Convert.ToInt32(e.RowIndex)
            If dtCurrentTable.Rows.Count > 1 Then
                dtCurrentTable.Rows.Remove(dtCurrentTable.Rows(rowIndex))
                drCurrentRow = dtCurrentTable.NewRow()
                ViewState("CurrentTable") = dtCurrentTable

                grvAdPaxID.DataSource = dtCurrentTable
                grvAdPaxID.DataBind()

                For i As Integer = 0 To grvAdPaxID.Rows.Count - 1
                    grvAdPaxID.Rows(i).Cells(0).Text = Convert.ToString(i + 1)
                Next
                SetPreviousData()
            End If
        End If
    End Sub

    Private Sub btn_refreshID_ServerClick(sender As Object, e As EventArgs) Handles btn_refreshID.ServerClick
        RefrescarView()
    End Sub
    ''' <summary>
    ''' Reports whether the session user appears in the emission-adviser table, and any error counts
    ''' as not an adviser. grvPaxCupoID_RowDataBound uses the result to widen the status list and
    ''' enable the ticket and invoice boxes.
    ''' </summary>
    Function AsesorEmision() As Boolean

        Dim sSQL As String = Nothing
        sSQL = "select * from dbo.Fv_BloqCupos_AsesorEmision where int_dni = @ci"

        Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
        da.SelectCommand.Parameters.AddWithValue("@ci", Session("User_CI").ToString)
        Dim dt As New DataTable()

        Try
            da.Fill(dt)

            If dt.Rows.Count > 0 Then
                AsesorEmision = True
            Else
                AsesorEmision = False
            End If
        Catch ex As Exception
            AsesorEmision = False
        End Try

    End Function

    ''' <summary>
    ''' Puts the chosen row into edit mode. RefrescarView then reloads the list from the database,
    ''' and that rebind with EditIndex set is what makes grvPaxCupoID_RowDataBound build the edit
    ''' controls.
    ''' </summary>
    Protected Sub grvPaxCupoID_RowEditing(sender As Object, e As GridViewEditEventArgs)
        grvPaxCupoID.EditIndex = e.NewEditIndex

        Dim dt As New DataTable()
        dt = Me.ViewState("Data")
        grvPaxCupoID.DataSource = dt
        grvPaxCupoID.DataBind()
        RefrescarView()

    End Sub

    ''' <summary>
    ''' Saves an edited passenger row. Choosing Pagado only opens the payment-attachment modal and
    ''' writes nothing; Anulado saves the row and also gives its seat back, as btn_actCupo does; any
    ''' other status saves the row alone. Each save goes to both the main and the _BK passenger
    ''' tables.
    ''' </summary>
    Protected Sub grvPaxCupoID_RowUpdating(sender As Object, e As GridViewUpdateEventArgs)
        Dim bitEstatus As Boolean = False
        Dim txt_Id_pax As TextBox = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("txt_EditId_paxID"), TextBox)
        Dim txt_Nombres As TextBox = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("txt_EditNombreID"), TextBox)
        Dim txt_Apellidos As TextBox = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("txt_EditApellidoID"), TextBox)
        Dim txt_Cedula As TextBox = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("txt_EditCiID"), TextBox)
        Dim txt_Telefono As TextBox = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("txt_EditTlfnoID"), TextBox)
        Dim Drp As DropDownList = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("drpcategory1"), DropDownList)
        Dim txt_FechaNac As TextBox = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("txt_EditfecNacID"), TextBox)
        ' An empty birth date becomes DateTime's default here, but the parameter below sends
        ' DBNull in that case, so the column is cleared rather than set to that default.
        Dim dt_fecha As DateTime = CDate(IIf(txt_FechaNac.Text = "", Nothing, txt_FechaNac.Text))

        Dim txt_Boleto As TextBox = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("txt_boletoID"), TextBox)
        Dim txt_Factura As TextBox = DirectCast(grvPaxCupoID.Rows(e.RowIndex).FindControl("txt_facturaID"), TextBox)

        Dim strQuery_Pax As String = Nothing

        ' Drp.Text returns the selected value, the numeric status id, which is compared with the
        ' Status_Pax member.
        If Drp.Text = Status_Pax.Pagado Then
            dv_AdjPagoID.Attributes.Add("class", "portfolio-modal modal fade in")
            dv_AdjPagoID.Style.Add("display", "block")
        Else
            If Drp.Text = Status_Pax.Anulado Then

                ' Same seat return as in the row command: taken minus one and remaining plus one,
                ' both taken from the modal spans. For example, 6 taken and 0 remaining become 5
                ' and 1.
                Dim int_cuposRsrv As Integer = CInt(sp_cuposTomdsRsrvID.InnerText)
                Dim int_cuposRest As Integer = CInt(sp_cupoRsrvdoID.InnerText) + 1  'El cupo se restaura al empastre
                Dim intReserva As Integer = CInt(lbl_intReservaID.InnerText)

                int_cuposRsrv = int_cuposRsrv - 1 'Se elimina el cupo

                strQuery_Pax = "update dbo.FV_BlqCupos_RegPaxCupos set str_nombres = @nombres, str_apellidos = @apellidos, int_cedula = @cedula, id_status = @status, int_telefono = @telefono,dt_fecha_nacimiento = @fecNac,str_boleto= @boleto,str_noFactura= @factura " & "where id_pax = @idPax " & " update dbo.FV_BlqCupos_RegPaxCupos_BK " & "set str_nombres = @nombres, str_apellidos = @apellidos, int_cedula = @cedula, id_status = @status, int_telefono = @telefono,dt_fecha_nacimiento = @fecNac,str_boleto= @boleto,str_noFactura= @factura " & "where id_pax = @idPax " & "UPDATE dbo.Fv_BloqCupos_Reservas " & "SET int_cuposTomados = '" & int_cuposRsrv & "'" & " WHERE id_reserva = " & intReserva & " UPDATE dbo.Fv_BloqCupos_CuposxLocalizador " & "SET int_cuposRest = " & int_cuposRest & " WHERE str_localizador = @localizador"
            Else
                strQuery_Pax = "update dbo.FV_BlqCupos_RegPaxCupos set str_nombres = @nombres, str_apellidos = @apellidos, int_cedula = @cedula, id_status = @status, int_telefono = @telefono,dt_fecha_nacimiento = @fecNac,str_boleto= @boleto,str_noFactura= @factura " & "where id_pax = @idPax" & " update dbo.FV_BlqCupos_RegPaxCupos_BK " & "set str_nombres = @nombres, str_apellidos = @apellidos, int_cedula = @cedula, id_status = @status, int_telefono = @telefono,dt_fecha_nacimiento = @fecNac,str_boleto= @boleto,str_noFactura= @factura " & "where id_pax = @idPax"

            End If

            Dim da As New SqlDataAdapter(strQuery_Pax, _str_Conexion)
            da.SelectCommand.Parameters.AddWithValue("@nombres", txt_Nombres.Text)
            da.SelectCommand.Parameters.AddWithValue("@apellidos", txt_Apellidos.Text)
            da.SelectCommand.Parameters.AddWithValue("@cedula", txt_Cedula.Text)
            ' The status is bound from the dropdown's selected value, so the stored id comes from
            ' FV_BlqCupos_status.
            da.SelectCommand.Parameters.AddWithValue("@status", Drp.Text)
            da.SelectCommand.Parameters.AddWithValue("@telefono", txt_Telefono.Text)
            da.SelectCommand.Parameters.AddWithValue("@fecNac", IIf(txt_FechaNac.Text = "", DBNull.Value, dt_fecha))
            da.SelectCommand.Parameters.AddWithValue("@boleto", txt_Boleto.Text)
            da.SelectCommand.Parameters.AddWithValue("@factura", txt_Factura.Text)
            da.SelectCommand.Parameters.AddWithValue("@idPax", txt_Id_pax.Text)
            ' @localizador is added for both query forms; only the annulment batch uses it.
            da.SelectCommand.Parameters.AddWithValue("@localizador", sp_localizadorID.InnerText)
            Dim dt As New DataTable()

            Try
                da.Fill(dt)

                Dim strCorreosAVE As String = "coordinacion1@empresa.example;coordinacion2@empresa.example"
                If Drp.Text = Status_Pax.Pagado Then 'si se notifica que un registro pasó a estatus "Pagado"
                    If sp_monedaID.InnerText = "USD" Then
                        strCorreosAVE += ";grupoventas@empresa.example"
                    End If
                End If

                If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or Session("User_CI").ToString = "10000011" Or Session("User_CI").ToString = "10000008" Or Session("User_CI").ToString = "10000009" Or Session("User_CI").ToString = "10000010" Then
                    objRequest.EnviarCorreo(Session("user_correo").ToString, "<html><body>Actualización de Cupo<br/><br/>ID Registro Pax: " & txt_Id_pax.Text & "<br/>Nombre Asesor: " & Session("user_nombre").ToString & "<br/>Localizador: " & sp_localizadorID.InnerText & "<br/>N° Reserva: " & lbl_intReservaID.InnerText & "<br/>DNI Pasajero: " & txt_Cedula.Text & "<br/>Estatus: " & Drp.Text & "<br/>Fecha Reserva: " & sp_fecrsrvaID.InnerText & "</body></html>", "tecnologia@empresa.example", strCorreosAVE, "Sistema de Reservas de cupos - Actualización en los cupos de una reserva")
                Else
                    objRequest.EnviarCorreo(Session("user_correo").ToString, "<html><body>Actualización de Cupo<br/><br/>ID Registro Pax: " & txt_Id_pax.Text & "<br/>Nombre Asesor: " & Session("user_nombre").ToString & "<br/>N° Reserva: " & lbl_intReservaID.InnerText & "<br/>DNI Pasajero: " & txt_Cedula.Text & "<br/>Estatus: " & Drp.Text & "<br/>Fecha Reserva: " & sp_fecrsrvaID.InnerText & "</body></html>", "tecnologia@empresa.example", strCorreosAVE, "Sistema de Reservas de cupos - Actualización en los cupos de una reserva")
                End If

                ' Leaving edit mode and clearing ViewState before reloading brings the grid back
                ' read-only and starts the add-passenger grid over with one blank row.
                grvPaxCupoID.EditIndex = -1
                Me.ViewState.Clear()
                dv_errorID.Visible = False
                dv_regOkID.Visible = True
                lbl_RegOkID.Text = "La actualización del registro fue correcta."
                Call LlenarGrvPaxCupos(CInt(lbl_intReservaID.InnerText))
                Call DetalleCuposxReserva(CInt(lbl_intReservaID.InnerText))

            Catch ex As Exception
                ' Errors end the same way as a success, out of edit mode with the list reloaded
                ' from the database, so the grid shows what was actually stored.
                dv_regOkID.Visible = False
                grvPaxCupoID.EditIndex = -1
                Me.ViewState.Clear()
                dv_errorID.Visible = True
                lbl_errorID.Text = "Hubo un error al actualizar el registro."
                Call LlenarGrvPaxCupos(CInt(lbl_intReservaID.InnerText))
                Call DetalleCuposxReserva(CInt(lbl_intReservaID.InnerText))
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Drops edit mode and reloads from the database, discarding the edited values.
    ''' </summary>
    Protected Sub grvPaxCupoID_RowCancelingEdit(sender As Object, e As GridViewCancelEditEventArgs)
        grvPaxCupoID.EditIndex = -1
        RefrescarView()
    End Sub
    ''' <summary>
    ''' Clears the messages and ViewState, then reloads the passenger list and seat spans for the
    ''' reservation in lbl_intReservaID. It expects that label to hold a number, which it does once
    ''' grvReservasID_RowCommand has opened a reservation.
    ''' </summary>
    Sub RefrescarView()
        dv_errorID.Visible = False
        dv_regOkID.Visible = False
        grvAdPaxID.DataSource = Nothing

        Me.ViewState.Clear()
        Call LlenarGrvPaxCupos(CInt(lbl_intReservaID.InnerText)) 'LLena grilla PaxCupos
        Call DetalleCuposxReserva(CInt(lbl_intReservaID.InnerText))

    End Sub

    Public Sub adjuntarArchivo()

    End Sub

    Private Sub btnTESTID_ServerClick(sender As Object, e As EventArgs) Handles btnTESTID.ServerClick
        MsgBox("botnTEST")
    End Sub

    ''' <summary>
    ''' Writes the Kiu locator typed in inpLocalKiuID to every passenger of the open reservation, in
    ''' both the main and the _BK tables. It then reloads the list in both outcomes, which refills
    ''' the input from the first passenger so it shows the stored value.
    ''' </summary>
    Private Sub lnk_editLocKiuID_ServerClick(sender As Object, e As EventArgs) Handles lnk_editLocKiuID.ServerClick

        Dim sSQL As String = Nothing

        sSQL = "update dbo.FV_BlqCupos_RegPaxCupos Set Localizador_Kiu = @kiu where int_nroReserva = @reserva " &
        " update dbo.FV_BlqCupos_RegPaxCupos_BK Set Localizador_Kiu = @kiu where int_nroReserva = @reserva "


        Dim da As New SqlDataAdapter(sSQL, _str_Conexion)
        da.SelectCommand.Parameters.AddWithValue("@kiu", inpLocalKiuID.Value)
        da.SelectCommand.Parameters.AddWithValue("@reserva", lbl_intReservaID.InnerText)
        Dim dt As New DataTable()

        Try
            da.Fill(dt)


            grvPaxCupoID.EditIndex = -1
            Me.ViewState.Clear()
            dv_errorID.Visible = False
            dv_regOkID.Visible = True
            lbl_RegOkID.Text = "La actualización del registro fue correcta."
            Call LlenarGrvPaxCupos(CInt(lbl_intReservaID.InnerText))
            Call DetalleCuposxReserva(CInt(lbl_intReservaID.InnerText))

        Catch ex As Exception
            dv_regOkID.Visible = False
            grvPaxCupoID.EditIndex = -1
            Me.ViewState.Clear()
            dv_errorID.Visible = True
            lbl_errorID.Text = "Hubo un error al actualizar el registro."
            Call LlenarGrvPaxCupos(CInt(lbl_intReservaID.InnerText))
            Call DetalleCuposxReserva(CInt(lbl_intReservaID.InnerText))
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the report chosen in lstReportesID with the current currency filter.
    ''' </summary>
    Private Sub btnConsultaID_ServerClick(sender As Object, e As EventArgs) Handles btnConsultaID.ServerClick
        ListarConsulta()
    End Sub

    Protected Sub grvBloqPaxID_RowCommand(sender As Object, e As GridViewCommandEventArgs)
    End Sub

End Class
