Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


''' <summary>
''' Registers a seat reservation against an allotment locator, taking flight, route, times, seats,
''' fare and currency from the query string that RegReserva builds, and lets the user enter
''' passengers in an editable grid. The passenger rows live in a DataTable kept in
''' ViewState("CurrentTable"). FirstGridViewRow creates it, and the add, delete, validate and save
''' paths copy textbox values between that table and grvCupoPaxID row by row, so both must hold the
''' same rows in the same order. On the first load the route and airline lists are bound before
''' QueryString_Reserva selects values in them. Saving validates the form and each passenger,
''' inserts the reservation, then inserts the passengers one at a time while lowering the locator's
''' remaining seats. A failed passenger step calls DeshacerReserva to remove the reservation and
''' give the seats back.
''' </summary>
Public Class reserva_cupos
    Inherits System.Web.UI.Page
    Dim objRequest As New request

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Hidden at the start of every request, so the days warning shows only on a response where
        ' QueryString_Reserva or txt_fecRsvID_TextChanged turns it back on.
        dv_infoDiasRsvID.Visible = False

        If Session("bitLogin") = True Then
            If Not Page.IsPostBack Then
                ' Order matters: both lists must be bound before QueryString_Reserva selects the
                ' route and airline passed in the query string.
                ListarRutas()
                ListarLineasAereas()
                UltmIdReserva()
                QueryString_Reserva()
            End If
        Else

            Response.Redirect("../login.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Fills the form from the keys RegReserva builds in its redirect (lc, fc, vl, nla, rt, hs, hl,
    ''' cp, tf, mn). Every key must be present, because QueryString returns Nothing for a missing
    ''' key and ToString then throws. After filling, it uses the seat count and the days left to
    ''' decide whether the passenger grid is created.
    ''' </summary>
    Sub QueryString_Reserva()
        Dim strMoneda As String = Nothing


        'Para poder poner manual la generacion del localizador, solo estos usarios podran editar el campo.
        If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or
            Session("User_CI").ToString = "10000005" Or Session("User_CI").ToString = "10000006" Or Session("User_CI").ToString = "10000007" Or Session("User_CI").ToString = "10000008" Then

            ' Only the User_CI values listed here see the locator box. For everyone else it is
            ' hidden, but its Text is still set below, and the save and seat queries read it.
            txt_localizadorID.Visible = True
        Else
            txt_localizadorID.Visible = False
        End If
        txt_localizadorID.Text = Request.QueryString("lc").ToString()

        txt_fecRsvID.Text = Request.QueryString("fc").ToString()
        inpNroVueloID.Value = Request.QueryString("vl").ToString()
        ' The nla value is assigned as a position, not as an id_la. It selects by index in the
        ' list ListarLineasAereas built, where index 0 is the placeholder, and text that does not
        ' convert to a number throws.
        lstLaID.SelectedIndex = Request.QueryString("nla").ToString()
        ' Setting Value on the route select picks the item whose value matches the route name,
        ' since value and text are both str_ruta.
        lst_RutaID.Value = Request.QueryString("rt").ToString()
        tmp_horasdaID.Value = Request.QueryString("hs").ToString()
        tmp_horalldaID.Value = Request.QueryString("hl").ToString()
        inpCuposID.Value = Request.QueryString("cp").ToString()
        inpTarifaID.Value = Request.QueryString("tf").ToString()
        strMoneda = Request.QueryString("mn").ToString()
        ' RegReserva sends "Bs.F" or "US" from its CASE, or an empty value when the currency code
        ' matched neither. Anything else is marked "¡ERROR!", which btnSaveID_Click rejects.
        If strMoneda <> "Bs.F" And strMoneda <> "US" Then
            inpMonedaID.Value = "¡ERROR!"
        Else
            inpMonedaID.Value = strMoneda
        End If


        'Validacion. Si la cantidad de cupos permitidas es 0, no se mostrara el campo de busqueda y la capa de los datos del localizador.
        If CInt(inpCuposID.Value) > 0 Then

            ' Reached only when cp is above zero. With zero remaining seats grvCupoPaxID is never
            ' bound, so no passenger rows exist and saving stops at the empty-grid check.
            Dim diff As Integer

            'Validacion: 08/02/2017. Si faltan menos de 4 días para la reserva no se permitira registrar la reserva.
            diff = DateDiff(DateInterval.Day, DateTime.Today, CDate(txt_fecRsvID.Text))

            ' DateDiff counts day boundaries from today. A reservation 3 days ahead gives 3 and
            ' warns, while 4 days ahead gives 4 and opens the grid directly. Past dates give
            ' negative values and also warn, and CDate throws if fc is not a date.
            If diff < 4 Then

                dv_infoDiasRsvID.Visible = True
                sp_DifDiaID.InnerText = "La fecha de reserva que selecciono, es menor a la cantidad de días (4) permitidos para el cierre de la reserva."

                ' Inside the four-day window only users found by AsesorEmision get a passenger
                ' grid. Others see the warning with no rows to fill.
                If AsesorEmision() Then
                    FirstGridViewRow()
                End If

            Else
                dv_infoDiasRsvID.Visible = False
                FirstGridViewRow()

            End If


        End If

    End Sub

    ''' <summary>
    ''' Binds airlines with id_la as value and str_descripcion as text, then puts the placeholder at
    ''' index 0. The save check and the nla index both depend on that position.
    ''' </summary>
    Sub ListarLineasAereas()
        Dim strQuery As String = Nothing
        strQuery = "select * from dbo.Fv_BlqCupos_Aerolineas"
        Dim adaptador As New SqlDataAdapter(strQuery, _str_Conexion)
        Dim tablaResult As New DataTable

        Try

            adaptador.Fill(tablaResult)

            If tablaResult.Rows.Count > 0 Then

                lstLaID.DataSource = tablaResult
                lstLaID.DataMember = "dbo.Fv_BlqCupos_Aerolineas"
                lstLaID.DataValueField = ("id_la")
                lstLaID.DataTextField = ("str_descripcion")
                lstLaID.DataBind()
                lstLaID.Items.Insert(0, "Seleccione la aerolinea")

            Else
                tablaResult = Nothing
                lstLaID.Items.Insert(0, "No hay datos")

            End If

        Catch ex As Exception
            ' A query failure leaves the list unbound and shows the generic error panel instead of
            ' throwing.
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Hubo un error. Contacte al administrador del sistema."
        End Try

    End Sub

    ''' <summary>
    ''' Text and value are both str_ruta, and the placeholder inserted after DataBind has the text
    ''' and value "Seleccione la ruta", which btnSaveID_Click compares against.
    ''' </summary>
    Sub ListarRutas()
        Dim strQuery As String = Nothing
        strQuery = "select DISTINCT str_ruta from dbo.Fv_BlqCupos_Rutas where bit_activo = 1 order by str_ruta asc "
        Dim adaptador As New SqlDataAdapter(strQuery, _str_Conexion)
        Dim tablaResult As New DataTable

        Try

            adaptador.Fill(tablaResult)

            If tablaResult.Rows.Count > 0 Then

                lst_RutaID.DataSource = tablaResult
                lst_RutaID.DataMember = "dbo.Fv_BlqCupos_Rutas"
                lst_RutaID.DataValueField = ("str_ruta")
                lst_RutaID.DataTextField = ("str_ruta")
                lst_RutaID.DataBind()
                lst_RutaID.Items.Insert(0, "Seleccione la ruta")

            Else
                tablaResult = Nothing
                lst_RutaID.Items.Insert(0, "No hay datos")

            End If

        Catch ex As Exception
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Hubo un error. Contacte al administrador del sistema."
        End Try
    End Sub

    ''' <summary>
    ''' Returns the highest id_reserva in the table, or 0 when the table is empty or the query
    ''' fails.
    ''' </summary>
    Function UltmIdReserva() As Integer
        Dim strQuery As String = Nothing
        Dim intNroReserva As Integer = 0

        strQuery = "select top(1) id_reserva from dbo.Fv_BloqCupos_Reservas order by id_reserva desc"
        Dim adaptador As New SqlDataAdapter(strQuery, _str_Conexion)
        Dim tablaResult As New DataTable


        Try

            adaptador.Fill(tablaResult)

            If tablaResult.Rows.Count > 0 Then

                ' The id column value is converted implicitly to Integer.
                intNroReserva = tablaResult.Rows(0).Item(0)

                Return intNroReserva

            Else

                Return intNroReserva

            End If

        Catch ex As Exception
            Return intNroReserva
        End Try

    End Function

    ''' <summary>
    ''' Resets the passenger grid to one empty row. The table stored in ViewState("CurrentTable") is
    ''' the shared state every passenger method reads, and it must keep the same rows in the same
    ''' order as grvCupoPaxID. Col5 is declared here but the copy methods put no passenger data in
    ''' it.
    ''' </summary>
    Private Sub FirstGridViewRow()
        Dim dt As DataTable = New DataTable()
        Dim dr As DataRow = Nothing
        dt.Columns.Add(New DataColumn("RowNumber", GetType(String)))
        dt.Columns.Add(New DataColumn("Col1", GetType(String)))
        dt.Columns.Add(New DataColumn("Col2", GetType(String)))
        dt.Columns.Add(New DataColumn("Col3", GetType(String)))
        dt.Columns.Add(New DataColumn("Col4", GetType(String)))
        dt.Columns.Add(New DataColumn("Col5", GetType(String)))
        dt.Columns.Add(New DataColumn("Col6", GetType(String)))

        dr = dt.NewRow()
        ' RowNumber is a String column, so the 1 is stored as "1".
        dr("RowNumber") = 1
        dr("Col1") = String.Empty
        dr("Col2") = String.Empty
        dr("Col3") = String.Empty
        dr("Col4") = String.Empty
        dr("Col5") = String.Empty
        dr("Col6") = String.Empty
        dt.Rows.Add(dr)

        'Nombre de la Tabla
        ViewState("CurrentTable") = dt
        ' The same table is both the ViewState copy and the grid's source, so the grid shows
        ' exactly one row after this.
        grvCupoPaxID.DataSource = dt
        grvCupoPaxID.DataBind()
    End Sub

    ''' <summary>
    ''' Adds an empty passenger row. First it checks each existing row and copies its textbox values
    ''' into the stored table, because rebinding recreates the textboxes and only the table keeps
    ''' what was typed. Any failing row ends the method before a row is added or the grid rebinds.
    ''' </summary>
    Private Sub AddNewRow()

        dv_regOkID.Visible = False
        dv_errorID.Visible = False

        Dim rowIndex As Integer = 0
        If ViewState("CurrentTable") IsNot Nothing Then

            Dim dtCurrentTable As DataTable = CType(ViewState("CurrentTable"), DataTable)
            Dim drCurrentRow As DataRow = Nothing
            If (dtCurrentTable.Rows.Count > 0) Then
                Dim txtNamePax As TextBox
                Dim txtDniPaxID As TextBox
                Dim txtApell As TextBox
                Dim txtTlfno As TextBox
                Dim txtCodFact As TextBox
                Dim strValid As Integer


                ' i runs from 1 to Count while rowIndex runs from 0 to Count-1, so grid row
                ' rowIndex and table row i-1 are the same passenger. The grid must have at least
                ' as many rows as the table.
                For i As Integer = 1 To dtCurrentTable.Rows.Count
                    txtNamePax = CType(grvCupoPaxID.Rows(rowIndex).Cells(1).FindControl("txtNamePaxID"), TextBox)
                    txtApell = CType(grvCupoPaxID.Rows(rowIndex).Cells(2).FindControl("txtApellPaxID"), TextBox)
                    txtDniPaxID = CType(grvCupoPaxID.Rows(rowIndex).Cells(3).FindControl("txtDniPaxID"), TextBox)
                    txtTlfno = CType(grvCupoPaxID.Rows(rowIndex).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                    txtCodFact = CType(grvCupoPaxID.Rows(rowIndex).Cells(6).FindControl("txtCodFactuID"), TextBox)
                    strValid = 0

                    ' IsNumeric rejects empty text, so a blank DNI fails here, and so does text
                    ' such as V123. The message gives the 1-based row i.
                    If Not IsNumeric(txtDniPaxID.Text) Then
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "Debe llenar el DNI del pasajero. Fila: " & i
                        Exit Sub
                    End If

                    'Validacion por si el pax es comaneje no puede viajar junto en la misma fecha de reserva
                    strValid = objRequest.RegistroValidacion(0, txt_localizadorID.Text, txtDniPaxID.Text, txt_fecRsvID.Text, 3)
                    ' A -1 from RegistroValidacion is taken to mean this DNI already has a
                    ' reservation on the chosen date, and it stops the add.
                    If strValid = -1 Then
                        dv_regOkID.Visible = False
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "El pasajero con el número de cédula: " & txtDniPaxID.Text & " - Ya existe en otra reserva para la fecha seleccionada."
                        Exit Sub
                    End If


                    ' A new row is built on each pass, but only the last one is added after the
                    ' loop, so its RowNumber is Count + 1. With 2 rows, the added row is numbered
                    ' 3.
                    drCurrentRow = dtCurrentTable.NewRow()
                    drCurrentRow("RowNumber") = i + 1

                    dtCurrentTable.Rows(i - 1)("Col1") = txtNamePax.Text
                    dtCurrentTable.Rows(i - 1)("Col2") = txtApell.Text
                    dtCurrentTable.Rows(i - 1)("Col3") = txtDniPaxID.Text
                    dtCurrentTable.Rows(i - 1)("Col4") = txtTlfno.Text
                    ' The birth-date box in cell 5 is not copied into the table, and
                    ' SetPreviousData does not restore it.
                    dtCurrentTable.Rows(i - 1)("Col6") = txtCodFact.Text

                    rowIndex = rowIndex + 1
                Next
                ' The new row's Col fields are DBNull, which SetPreviousData turns into empty text
                ' through ToString.
                dtCurrentTable.Rows.Add(drCurrentRow)
                ViewState("CurrentTable") = dtCurrentTable
                grvCupoPaxID.DataSource = dtCurrentTable
                grvCupoPaxID.DataBind()
            End If
        Else
            Response.Write("Lista Vacía")
        End If
        ' Runs after the rebind to put the stored values back into the recreated textboxes.
        SetPreviousData()
    End Sub

    'Metodo para poblar desde el postback
    Private Sub SetPreviousData()
        ' Copies each stored row back into the textboxes of the grid row with the same index, with
        ' Col6 going to the cell-6 box.
        Dim rowIndex As Integer = 0
        If ViewState("CurrentTable") IsNot Nothing Then
            Dim dt As DataTable = CType(ViewState("CurrentTable"), DataTable)
            If (dt.Rows.Count > 0) Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim txtCol1 As TextBox = CType(grvCupoPaxID.Rows(rowIndex).Cells(1).FindControl("txtNamePaxID"), TextBox)
                    Dim txtCol2 As TextBox = CType(grvCupoPaxID.Rows(rowIndex).Cells(2).FindControl("txtApellPaxID"), TextBox)
                    Dim txtCol3 As TextBox = CType(grvCupoPaxID.Rows(rowIndex).Cells(3).FindControl("txtDniPaxID"), TextBox)
                    Dim txtCol4 As TextBox = CType(grvCupoPaxID.Rows(rowIndex).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                    Dim txtCol5 As TextBox = CType(grvCupoPaxID.Rows(rowIndex).Cells(6).FindControl("txtCodFactuID"), TextBox)

                    txtCol1.Text = dt.Rows(i)("Col1").ToString()
                    txtCol2.Text = dt.Rows(i)("Col2").ToString()
                    txtCol3.Text = dt.Rows(i)("Col3").ToString()
                    txtCol4.Text = dt.Rows(i)("Col4").ToString()
                    txtCol5.Text = dt.Rows(i)("Col6").ToString()
                    rowIndex = rowIndex + 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same copy from textboxes into the stored table as AddNewRow, but without validation
    ''' and without adding a row. RowDeleting calls it so edits made before a delete are kept.
    ''' </summary>
    Private Sub SetRowData()
        Dim rowIndex As Integer = 0
        If ViewState("CurrentTable") IsNot Nothing Then

            Dim dtCurrentTable As DataTable = CType(ViewState("CurrentTable"), DataTable)
            Dim drCurrentRow As DataRow = Nothing
            If (dtCurrentTable.Rows.Count > 0) Then
                Dim txtCol1 As TextBox
                Dim txtCol2 As TextBox
                Dim txtCol3 As TextBox
                Dim txtCol4 As TextBox
                Dim txtCol5 As TextBox

                For i As Integer = 1 To dtCurrentTable.Rows.Count
                    txtCol1 = CType(grvCupoPaxID.Rows(rowIndex).Cells(1).FindControl("txtNamePaxID"), TextBox)
                    txtCol2 = CType(grvCupoPaxID.Rows(rowIndex).Cells(2).FindControl("txtApellPaxID"), TextBox)
                    txtCol3 = CType(grvCupoPaxID.Rows(rowIndex).Cells(3).FindControl("txtDniPaxID"), TextBox)
                    txtCol4 = CType(grvCupoPaxID.Rows(rowIndex).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                    txtCol5 = CType(grvCupoPaxID.Rows(rowIndex).Cells(6).FindControl("txtCodFactuID"), TextBox)

                    drCurrentRow = dtCurrentTable.NewRow()
                    drCurrentRow("RowNumber") = i + 1

                    dtCurrentTable.Rows(i - 1)("Col1") = txtCol1.Text
                    dtCurrentTable.Rows(i - 1)("Col2") = txtCol2.Text
                    dtCurrentTable.Rows(i - 1)("Col3") = txtCol3.Text
                    dtCurrentTable.Rows(i - 1)("Col4") = txtCol4.Text
                    dtCurrentTable.Rows(i - 1)("Col6") = txtCol5.Text
                    rowIndex = rowIndex + 1
                Next
                ViewState("CurrentTable") = dtCurrentTable
            End If

        Else
            Response.Write("Lista Vacía")
        End If
    End Sub


    ''' <summary>
    ''' Saves the typed values first, then removes the row by its grid index, which matches the
    ''' table index because both keep the same order. A table with one row is left as it is, so the
    ''' last remaining row cannot be deleted.
    ''' </summary>
    Protected Sub grvCupoPaxID_RowDeleting(sender As Object, e As GridViewDeleteEventArgs)
        dv_errorID.Visible = False
        dv_regOkID.Visible = False
        SetRowData()
        If ViewState("CurrentTable") IsNot Nothing Then
            Dim dt As DataTable = CType(ViewState("CurrentTable"), DataTable)
            Dim drCurrentRow As DataRow = Nothing
            Dim rowIndex As Integer = Convert.ToInt32(e.RowIndex)
            If dt.Rows.Count > 1 Then
                dt.Rows.Remove(dt.Rows(rowIndex))
                drCurrentRow = dt.NewRow()
                ViewState("CurrentTable") = dt
                grvCupoPaxID.DataSource = dt
                grvCupoPaxID.DataBind()
                ' Cell 0 is renumbered from the grid position after the rebind. Deleting row 2 of
                ' 3 shows 1 and 2 rather than the stored RowNumber values 1 and 3.
                For i As Integer = 0 To grvCupoPaxID.Rows.Count - 1
                    grvCupoPaxID.Rows(i).Cells(0).Text = Convert.ToString(i + 1)
                Next
                ' The rebind recreated the textboxes, so the values saved by SetRowData are
                ' written back into them.
                SetPreviousData()
            End If
        End If
    End Sub

    Protected Sub btnAddID_Click(sender As Object, e As EventArgs)
        AddNewRow()
    End Sub

    ''' <summary>
    ''' Validates the form in a fixed order and stops at the first failure, showing its message in
    ''' dv_errorID. It then checks each passenger, inserts the reservation to get its new id, and
    ''' inserts the passengers one by one, lowering the locator's remaining seats each time. A
    ''' failed passenger step calls DeshacerReserva with the number of passengers already inserted.
    ''' </summary>
    Protected Sub btnSaveID_Click(sender As Object, e As EventArgs)

        Dim boolHecho As Boolean = False
        Dim intTotalCupos As Integer = 0
        Dim intRestCupos As Integer = 0

        'COntador de filas en el gridView
        Dim GridRows As Integer = 0
        ' Counts grid rows, which match the stored table. A freshly reset grid has one blank row,
        ' so the count is 1, not 0, and that blank row reaches the DNI check.
        GridRows = grvCupoPaxID.Rows.Count

        Dim rowIndex As Integer = 0


        ' Zero rows occurs when the grid was never bound, for instance when QueryString_Reserva
        ' found no remaining seats or the four-day rule kept the grid closed.
        If GridRows = 0 Then
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe agregar pasajeros a la reserva."

            Exit Sub
        End If

        If txt_fecRsvID.Text = "" Or txt_fecRsvID.Text = Nothing Or Not IsDate(txt_fecRsvID.Text) Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe elegir una fecha de reserva."
            Exit Sub
        End If

        If txt_localizadorID.Text = "" Or txt_localizadorID.Text = Nothing Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe ingresar un número de localizador."
            Exit Sub
        End If

        If inpNroVueloID.Value = "" Or inpNroVueloID.Value = Nothing Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe ingresar un número de vuelo."
            Exit Sub
        End If

        ' Index 0 is the placeholder inserted by ListarLineasAereas.
        If lstLaID.SelectedValue = "0" Or lstLaID.SelectedIndex = 0 Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe seleccionar una línea aérea."
            Exit Sub
        End If

        ' This is the exact placeholder value ListarRutas inserts.
        If lst_RutaID.Value = "Seleccione la ruta" Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe seleccionar una ruta."
            Exit Sub
        End If

        If tmp_horasdaID.Value = "" Or tmp_horasdaID.Value = Nothing Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe seleccionar un horario de salida."
            Exit Sub
        End If

        If tmp_horalldaID.Value = "" Or tmp_horalldaID.Value = Nothing Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe seleccionar un horario de llegada."
            Exit Sub
        End If

        ' OrElse keeps the order needed here: the comparison with 0 converts the text to a number,
        ' so empty text must be caught first.
        If inpCuposID.Value = "" OrElse inpCuposID.Value = 0 OrElse inpCuposID.Value = Nothing Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "La cantidad de cupos no puede estar vacío o en 0."
            Exit Sub
        End If

        ' For example, 3 remaining seats with 4 passenger rows is rejected, while 3 seats with 3
        ' rows passes.
        If CInt(inpCuposID.Value) < GridRows Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "La catidad de pasajeros registrados no puede ser mayor a la cantidad de cupos."
            Exit Sub
        End If


        If CInt(inpCuposID.Value) = 0 Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "La catidad de cupos debe ser mayor a 0."
            Exit Sub
        End If

        ' "¡ERROR!" is the marker QueryString_Reserva writes for an unknown currency.
        If inpMonedaID.Value = "¡ERROR!" Then
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "El tipo de Moneda, no es la correcta."
            Exit Sub
        Else

            'Cada pasajero de la reserva, no solo el primero
            If GridRows > 0 Then
                Dim strValid As String = ""
                ' ValidarPaxReserva returns 0 when every row passes. It returns -2 with the
                ' failing row number in strValid, or -1 with the duplicated DNI in strValid.
                Dim intValid As Integer = ValidarPaxReserva(strValid)
                If intValid = -2 Then
                    dv_regOkID.Visible = False
                    dv_errorID.Visible = True
                    lbl_errorID.Text = "Debe llenar el DNI del pasajero. Fila: " & strValid
                    Exit Sub
                End If
                ' On a duplicate, the grid is reset to one blank row, so every passenger already
                ' typed is discarded.
                If intValid = -1 Then
                    dv_regOkID.Visible = False
                    dv_errorID.Visible = True
                    lbl_errorID.Text = "El pasajero con el número de cédula: " & strValid & " - Ya existe para el localizador seleccionado."

                    'Reiniciar el gridview 
                    FirstGridViewRow()

                    Exit Sub
                End If

            End If


            Dim strConsultaIUD As String = Nothing
            ' The session user is stored both as the advisor and as the one who registered the
            ' record.
            Dim strUserAsesor As String = Session("User_CI").ToString
            Dim strObservaciones As String = txtObservacionesID.InnerText
            Dim strHoraSalida As String = tmp_horasdaID.Value
            Dim strHoraLlegada As String = tmp_horalldaID.Value
            Dim intUltimoId As Integer = 0

            'Variables para el Registro de Pax en la reserva
            Dim dblTarifa As Double = CDbl(inpTarifaID.Value)
            Dim dblTarifaTotal As Double = 0
            Dim dtHoraSistema As Date = Date.Now
            ' Formatting to text and converting back through CDate yields the current culture's
            ' date-time text. The Replace calls remove the a.m./p.m. markers that format can
            ' include.
            Dim strHoraSistema As String = CDate(dtHoraSistema.ToString("dd/MM/yyyy HH:mm:ss"))
            strHoraSistema = strHoraSistema.Replace("a.m.", "")
            strHoraSistema = strHoraSistema.Replace("p.m.", "")
            ' The total fare is the unit fare times the number of passenger rows, so 150 for 3
            ' passengers gives 450.
            dblTarifaTotal = (dblTarifa * GridRows)

            'Mandar a validar los cupos del localizador seleccionado que se esta registrando 
            InfoCupos(intTotalCupos, intRestCupos)

            ' intTotalCupos from the InfoCupos call just above fills @cuposAsignados. The INSERT
            ' and SELECT SCOPE_IDENTITY() run as one batch, so the result set holds the id created
            ' by this insert. Status '5' and 7 for int_diasRest are fixed values.
            strConsultaIUD = "INSERT INTO dbo.Fv_BloqCupos_Reservas(str_nroLocalizador,str_nroVuelo,str_aerolinea,str_ruta,int_cuposAsignados,int_cuposTomados,dt_fecReg," &
                        "dt_fecReserva,id_asesor,str_registro,id_status, str_observaciones, tm_horaSalida, tm_horaLlegada, int_diasRest, dc_tarifa,dc_tarifaTotal)" &
                        " VALUES(@localizador,@nroVuelo,@aerolinea,@ruta,@cuposAsignados," &
                        "@cuposTomados,@fecReg,@fecReserva,@asesor,@registro,'5',@observaciones," &
                         "@horaSalida,@horaLlegada,7,@tarifa,@tarifaTotal)" &
                        " SELECT SCOPE_IDENTITY()"

            ' The batch runs through the adapter's SelectCommand, so Fill both executes the INSERT
            ' and captures the identity row.
            Dim adaptador As New SqlDataAdapter(strConsultaIUD, _str_Conexion)
            adaptador.SelectCommand.Parameters.AddWithValue("@localizador", txt_localizadorID.Text)
            adaptador.SelectCommand.Parameters.AddWithValue("@nroVuelo", inpNroVueloID.Value)
            adaptador.SelectCommand.Parameters.AddWithValue("@aerolinea", lstLaID.SelectedValue)
            adaptador.SelectCommand.Parameters.AddWithValue("@ruta", lst_RutaID.Value)
            adaptador.SelectCommand.Parameters.AddWithValue("@cuposAsignados", CStr(intTotalCupos))
            adaptador.SelectCommand.Parameters.AddWithValue("@cuposTomados", CStr(GridRows))
            adaptador.SelectCommand.Parameters.AddWithValue("@fecReg", strHoraSistema)
            ' The date is parsed and sent back as text in the current culture's format.
            adaptador.SelectCommand.Parameters.AddWithValue("@fecReserva", CStr(CDate(txt_fecRsvID.Text)))
            adaptador.SelectCommand.Parameters.AddWithValue("@asesor", strUserAsesor)
            adaptador.SelectCommand.Parameters.AddWithValue("@registro", strUserAsesor)
            adaptador.SelectCommand.Parameters.AddWithValue("@observaciones", If(strObservaciones, ""))
            adaptador.SelectCommand.Parameters.AddWithValue("@horaSalida", strHoraSalida)
            adaptador.SelectCommand.Parameters.AddWithValue("@horaLlegada", strHoraLlegada)
            ' Converting the Double to text uses the current culture, and a comma decimal
            ' separator is then swapped for a point, so 1234,5 becomes 1234.5.
            adaptador.SelectCommand.Parameters.AddWithValue("@tarifa", Replace(dblTarifa, ",", "."))
            adaptador.SelectCommand.Parameters.AddWithValue("@tarifaTotal", Replace(dblTarifaTotal, ",", "."))
            Dim tablaResult As New DataTable

            Try

                ' A failure here goes to the outer Catch before any passenger is written.
                adaptador.Fill(tablaResult)

                Dim strQuery As String = Nothing
                intUltimoId = 0
                rowIndex = 0

                'Pax de la reserva
                If ViewState("CurrentTable") IsNot Nothing Then
                    Dim dtCurrentTable As DataTable = CType(ViewState("CurrentTable"), DataTable)
                    Dim drCurrentRow As DataRow = Nothing
                    ' The new reservation id is read from row 0 of the batch result, and a value
                    ' of 0 is treated as a failed insert.
                    If dtCurrentTable.Rows.Count > 0 Then

                        'El id que genero este INSERT, no el ultimo de la tabla
                        intUltimoId = tablaResult.Rows(0).Item(0)

                        'Validar el id traido de la ultima reserva. si llega con "0" es error
                        If intUltimoId = 0 Then

                            dv_regOkID.Visible = False
                            dv_errorID.Visible = True
                            lbl_errorID.Text = "El identificador de la reserva esta en 0. Contacte al administrador del sistema."
                            Exit Sub
                        Else

                            dv_errorID.Visible = False
                            dv_regOkID.Visible = False

                            Dim txtNamePax As TextBox
                            Dim txtDniPaxID As TextBox
                            Dim txtApell As TextBox
                            Dim txtTlfno As TextBox
                            Dim txtFecNacim As TextBox
                            Dim txtCodFact As TextBox
                            Dim expnacim As Date
                            Dim intMoneda As Integer = 0


                            ' rowIndex counts the passengers already inserted for this
                            ' reservation, so it is the number of seats DeshacerReserva hands
                            ' back. A failure on the third passenger returns 2.
                            For i As Integer = 1 To dtCurrentTable.Rows.Count
                                txtNamePax = CType(grvCupoPaxID.Rows(rowIndex).Cells(1).FindControl("txtNamePaxID"), TextBox)
                                txtApell = CType(grvCupoPaxID.Rows(rowIndex).Cells(2).FindControl("txtApellPaxID"), TextBox)
                                txtDniPaxID = CType(grvCupoPaxID.Rows(rowIndex).Cells(3).FindControl("txtDniPaxID"), TextBox)
                                txtTlfno = CType(grvCupoPaxID.Rows(rowIndex).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                                txtFecNacim = CType(grvCupoPaxID.Rows(rowIndex).Cells(5).FindControl("txtFecNcmntoPaxID"), TextBox)
                                txtCodFact = CType(grvCupoPaxID.Rows(rowIndex).Cells(6).FindControl("txtCodFactuID"), TextBox)
                                ' Empty text becomes Nothing, the Date default. Other text is
                                ' converted by CType, and text that is not a date throws into the
                                ' outer Catch.
                                expnacim = CType(IIf(txtFecNacim.Text = "", Nothing, txtFecNacim.Text), Date)
                                intMoneda = 0

                                ' Only the two currency texts get this far, since "¡ERROR!" was
                                ' rejected earlier, so one of the two checks sets intMoneda.
                                If inpMonedaID.Value = "Bs.F" Then
                                    intMoneda = Tipo_Moneda.Nacional
                                End If

                                If inpMonedaID.Value = "US" Then
                                    intMoneda = Tipo_Moneda.Internacional
                                End If

                                ' Checked before each passenger rather than once. A -1 from
                                ' Alerta_CuposxLocalizador is taken as the locator having no seats
                                ' left, and the whole reservation is undone, returning the
                                ' rowIndex seats already taken.
                                If objRequest.Alerta_CuposxLocalizador(txt_localizadorID.Text) = -1 Then
                                    DeshacerReserva(intUltimoId, rowIndex)
                                    dv_regOkID.Visible = False
                                    dv_errorID.Visible = True
                                    lbl_errorID.Text = "La cantidad de cupos para el localizador estan agotados."
                                    Exit Sub
                                End If


                                dv_errorID.Visible = False
                                dv_regOkID.Visible = False

                                'Obtenemos la cantidad de cupos nuevamente y en base a ella, se calculan los restantes
                                InfoCupos(intTotalCupos, intRestCupos)
                                'Se resta el pax que se va a registrar en la reserva
                                intRestCupos = intRestCupos - 1

                                ' The remaining count is re-read before each passenger and lowered
                                ' by one, and the UPDATE writes that value instead of subtracting
                                ' in SQL. For example, 5 remaining is written as 4, then re-read
                                ' as 4 and written as 3. InfoCupos also refreshes inpCuposID with
                                ' the value it reads.
                                strQuery = "INSERT INTO dbo.FV_BlqCupos_RegPaxCupos(int_nroReserva,str_apellidos,str_nombres,int_cedula,int_telefono,id_status,dt_fecRegistro,str_registro,str_localizador,dt_fecha_nacimiento,int_moneda,str_codFactCliente)" &
                                       " VALUES(@nroReserva," &
                                            "@apellidos," &
                                            "@nombres," &
                                            "@cedula," &
                                            "@telefono," &
                                            "'1'," &
                                            "GETDATE()" & "," &
                                            "@registro," &
                                            "@localizador," &
                                            "@fecNacimiento," &
                                            "@moneda," &
                                            "@codFact) " &
                                        " UPDATE dbo.Fv_BloqCupos_CuposxLocalizador " &
                                        " SET int_cuposRest = @cuposRest" &
                                        " WHERE str_localizador = @localizador"

                                ' The passenger insert and the seat update go to the server as one
                                ' batch, with status '1' and GETDATE() set in SQL.
                                Dim adaptador1 As New SqlDataAdapter(strQuery, _str_Conexion)
                                adaptador1.SelectCommand.Parameters.AddWithValue("@nroReserva", CStr(intUltimoId))
                                adaptador1.SelectCommand.Parameters.AddWithValue("@apellidos", txtApell.Text)
                                adaptador1.SelectCommand.Parameters.AddWithValue("@nombres", txtNamePax.Text)
                                adaptador1.SelectCommand.Parameters.AddWithValue("@cedula", txtDniPaxID.Text)
                                adaptador1.SelectCommand.Parameters.AddWithValue("@telefono", txtTlfno.Text)
                                adaptador1.SelectCommand.Parameters.AddWithValue("@registro", strUserAsesor)
                                adaptador1.SelectCommand.Parameters.AddWithValue("@localizador", txt_localizadorID.Text)
                                ' The birth date is sent as the Date converted to text, or as
                                ' DBNull when the box is empty.
                                adaptador1.SelectCommand.Parameters.AddWithValue("@fecNacimiento", IIf(txtFecNacim.Text = "", DBNull.Value, CStr(expnacim)))
                                adaptador1.SelectCommand.Parameters.AddWithValue("@moneda", CStr(intMoneda))
                                adaptador1.SelectCommand.Parameters.AddWithValue("@codFact", txtCodFact.Text)
                                adaptador1.SelectCommand.Parameters.AddWithValue("@cuposRest", intRestCupos)
                                Dim tablaResult1 As New DataTable

                                ' If this passenger's batch fails, the reservation, its passengers
                                ' and the seats taken so far are undone. DeshacerReserva runs
                                ' inside the Catch, so a failure of its own reaches the outer
                                ' Catch.
                                Try
                                    adaptador1.Fill(tablaResult1)
                                Catch ex As Exception
                                    DeshacerReserva(intUltimoId, rowIndex)
                                    dv_regOkID.Visible = False
                                    dv_errorID.Visible = True
                                    lbl_errorID.Text = "Hubo un error. Contacte al administrador del sistema."
                                    Exit Sub

                                End Try

                                drCurrentRow = dtCurrentTable.NewRow()
                                drCurrentRow("RowNumber") = i + 1
                                rowIndex = rowIndex + 1
                            Next

                        End If
                    End If
                Else
                    Response.Write("Lista Vacía")
                End If

                'Envio de correo
                Dim strReceptor As String = "usuario1@empresa.example;usuario2@empresa.example"

                ' The listed User_CI values get a message that includes the locator, and other
                ' advisors get the same message without it. Values typed by users are HTML-encoded
                ' before they go into the body.
                If Session("User_CI").ToString = "10000001" Or Session("User_CI").ToString = "10000002" Or Session("User_CI").ToString = "10000003" Or Session("User_CI").ToString = "10000004" Or
                Session("User_CI").ToString = "10000005" Or Session("User_CI").ToString = "10000006" Or Session("User_CI").ToString = "10000007" Or Session("User_CI").ToString = "10000008" Then
                    'Correo con el localizador
                    objRequest.EnviarCorreo(Session("user_correo").ToString(), "<html><body>Registro de nueva reserva<br/><br/>Nombre Asesor: " & Server.HtmlEncode(Session("user_nombre").ToString()) &
                                            "<br/>Localizador: " & Server.HtmlEncode(txt_localizadorID.Text) &
                                            "<br/>N° Reserva: " & intUltimoId &
                                            "<br/>Fecha de Reserva: " & Server.HtmlEncode(txt_fecRsvID.Text) &
                                            "<br/>Estatus: Reservado</body></html>", "tecnologia@empresa.example",
                                            strReceptor, "Sistema de Reservas de cupos - Registro de reserva")
                Else

                    'Correo sin el localizador para el resto de los asesores
                    objRequest.EnviarCorreo(Session("user_correo").ToString(), "<html><body>Registro de nueva reserva<br/><br/>Nombre Asesor: " & Server.HtmlEncode(Session("user_nombre").ToString()) &
                                                                           "<br/>N° Reserva: " & intUltimoId &
                                                                           "<br/>Fecha de Reserva: " & Server.HtmlEncode(txt_fecRsvID.Text) &
                                                                           "<br/>Estatus: Reservado</body></html>", "tecnologia@empresa.example",
                                                                           strReceptor, "Sistema de Reservas de cupos - Registro de reserva")

                End If

                'Validamos y cerramos
                boolHecho = True
                ' On success the form is reset in this order: a new blank grid, then cleared
                ' fields, then the message with the new reservation number, which
                ' InicializarCampos does not touch.
                If boolHecho = True Then
                    'Responder que se registro 
                    dv_errorID.Visible = False
                    lbl_errorID.Visible = False
                    dv_regOkID.Visible = True
                    UltmIdReserva()

                    'Sacar el ultimo id / 
                    FirstGridViewRow()

                    'Inicializar campos
                    InicializarCampos()
                    lbl_RegOkID.Text = "La reserva fue registrada correctamente. Tiene 24 horas para registrar el pago. N° reserva: " & intUltimoId
                End If

            Catch exc As Exception
                ' Exceptions anywhere in the Try that are not handled inside it end here with the
                ' generic message.
                dv_regOkID.Visible = False
                dv_errorID.Visible = True
                lbl_errorID.Text = "Hubo un error. Contacte al administrador del sistema."

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Deshace una reserva que no se pudo completar: borra sus pasajeros y la reserva, y devuelve al
    ''' localizador los cupos que ya habian tomado (intPaxRegistrados).
    ''' </summary>
    Sub DeshacerReserva(intReserva As Integer, intPaxRegistrados As Integer)
        ' The four statements run as one batch. They delete the passenger rows, their copies in
        ' the _BK table and the reservation, then add @pax seats back to the locator read from
        ' txt_localizadorID, which must still hold the locator when this runs. There is no Try
        ' here, so a failure propagates to the caller.
        Dim strQuery As String = "DELETE FROM dbo.FV_BlqCupos_RegPaxCupos WHERE int_nroReserva = @reserva" &
                                 " DELETE FROM dbo.FV_BlqCupos_RegPaxCupos_BK WHERE int_nroReserva = @reserva" &
                                 " DELETE FROM dbo.Fv_BloqCupos_Reservas WHERE id_reserva = @reserva" &
                                 " UPDATE dbo.Fv_BloqCupos_CuposxLocalizador SET int_cuposRest = int_cuposRest + @pax WHERE str_localizador = @localizador"
        Dim adaptador As New SqlDataAdapter(strQuery, _str_Conexion)
        adaptador.SelectCommand.Parameters.AddWithValue("@reserva", intReserva)
        adaptador.SelectCommand.Parameters.AddWithValue("@pax", intPaxRegistrados)
        adaptador.SelectCommand.Parameters.AddWithValue("@localizador", txt_localizadorID.Text)
        adaptador.Fill(New DataTable)
    End Sub

    ''' <summary>
    ''' Clears the reservation fields after a save. inpCuposID drops to 0, while the airline list
    ''' and the times keep their values.
    ''' </summary>
    Sub InicializarCampos()
        txt_fecRsvID.Text = Nothing
        txt_localizadorID.Text = Nothing
        inpNroVueloID.Value = Nothing

        lst_RutaID.Value = Nothing

        inpCuposID.Value = 0
        txtObservacionesID.InnerText = Nothing

    End Sub

    'Retorna -1 con la cedula que ya existe en strDni, o -2 con la fila cuya cedula no es un numero
    Function ValidarPaxReserva(ByRef strDni As String) As Integer

        Dim rowIndex As Integer = 0
        Dim intRegistroValidacion As Integer = 0

        If ViewState("CurrentTable") IsNot Nothing Then

            Dim dtCurrentTable As DataTable = CType(ViewState("CurrentTable"), DataTable)
            Dim drCurrentRow As DataRow = Nothing
            If (dtCurrentTable.Rows.Count > 0) Then
                Dim txtNamePax As TextBox
                Dim txtDniPaxID As TextBox
                Dim txtApell As TextBox
                Dim txtTlfno As TextBox
                Dim txtCodFact As TextBox


                ' Uses the same row walk as AddNewRow: grid row rowIndex pairs with table row i-1,
                ' and the first failing row ends the check.
                For i As Integer = 1 To dtCurrentTable.Rows.Count
                    txtNamePax = CType(grvCupoPaxID.Rows(rowIndex).Cells(1).FindControl("txtNamePaxID"), TextBox)
                    txtApell = CType(grvCupoPaxID.Rows(rowIndex).Cells(2).FindControl("txtApellPaxID"), TextBox)
                    txtDniPaxID = CType(grvCupoPaxID.Rows(rowIndex).Cells(3).FindControl("txtDniPaxID"), TextBox)
                    txtTlfno = CType(grvCupoPaxID.Rows(rowIndex).Cells(4).FindControl("txtTlfnoPaxID"), TextBox)
                    txtCodFact = CType(grvCupoPaxID.Rows(rowIndex).Cells(6).FindControl("txtCodFactuID"), TextBox)


                    If Not IsNumeric(txtDniPaxID.Text) Then
                        ' strDni gets the 1-based row number as text for the -2 case.
                        strDni = i
                        Return -2
                    End If

                    'Validacion por si el pax es comaneje no puede viajar junto en la misma fecha de reserva
                    intRegistroValidacion = objRequest.RegistroValidacion(0, txt_localizadorID.Text, txtDniPaxID.Text, txt_fecRsvID.Text, 3)

                    If intRegistroValidacion = -1 Then
                        strDni = txtDniPaxID.Text
                        Return intRegistroValidacion
                    End If

                    drCurrentRow = dtCurrentTable.NewRow()
                    drCurrentRow("RowNumber") = i + 1

                    rowIndex = rowIndex + 1
                Next

            End If
            ' A result of 0 means every row passed, and 0 is also returned for an empty table.
            Return 0
        Else
            Response.Write("Lista Vacía")
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Refreshes the remaining-seat count for the locator just typed by calling InfoCupos with no
    ''' ByRef arguments.
    ''' </summary>
    Private Sub txt_localizadorID_TextChanged(sender As Object, e As EventArgs) Handles txt_localizadorID.TextChanged

        InfoCupos()

    End Sub

    ''' <summary>
    ''' Reads total and remaining seats for the locator in txt_localizadorID, writes the remaining
    ''' count to inpCuposID, and returns both through the optional ByRef arguments. With no matching
    ''' row, inpCuposID becomes 0 and the ByRef values stay as passed. On a query error nothing
    ''' changes.
    ''' </summary>
    Sub InfoCupos(Optional ByRef intTotalCupos As Integer = 0, Optional ByRef intRestCupos As Integer = 0)
        Dim strQuery As String = Nothing
        Dim strVarLocalizador As String = Nothing

        Dim intCupos As Integer = 0
        Dim intCuposRest As Integer = 0

        strVarLocalizador = txt_localizadorID.Text
        strQuery = Nothing

        strQuery = "select int_cupos, int_cuposRest from dbo.Fv_BloqCupos_CuposxLocalizador where str_localizador = @localizador"
        Dim adaptador As New SqlDataAdapter(strQuery, _str_Conexion)
        adaptador.SelectCommand.Parameters.AddWithValue("@localizador", strVarLocalizador)
        Dim tablaResult As New DataTable

        Try

            adaptador.Fill(tablaResult)

            If tablaResult.Rows.Count > 0 Then

                ' Column 0 is int_cupos and column 1 is int_cuposRest, in the order of the select.
                intTotalCupos = tablaResult.Rows(0).Item(0)
                intRestCupos = tablaResult.Rows(0).Item(1)
                inpCuposID.Value = intRestCupos

            Else
                inpCuposID.Value = 0

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows the days left before the reservation closes, counted as day boundaries from today
    ''' minus 5. A date 10 days ahead shows 5, and one 3 days ahead shows -2. Text that is not a
    ''' date leaves the panel hidden, since Page_Load hides it on each request.
    ''' </summary>
    Private Sub txt_fecRsvID_TextChanged(sender As Object, e As EventArgs) Handles txt_fecRsvID.TextChanged

        Dim intDiferencia As Integer

        If Not IsDate(txt_fecRsvID.Text) Then Exit Sub
        intDiferencia = DateDiff(DateInterval.Day, DateTime.Today, CDate(txt_fecRsvID.Text))
        intDiferencia = intDiferencia - 5

        dv_infoDiasRsvID.Visible = True
        sp_DifDiaID.InnerText = "Días para cierre de la reserva: " & intDiferencia


    End Sub

    Private Sub grvCupoPaxID_RowDeleting1(sender As Object, e As GridViewDeleteEventArgs) Handles grvCupoPaxID.RowDeleting

    End Sub


    ''' <summary>
    ''' Returns True when the session user's DNI has a row in the emission-advisor table. No row or
    ''' a query error gives False, which keeps the passenger grid closed inside the four-day window.
    ''' </summary>
    Function AsesorEmision() As Boolean

        Dim strQuery As String = Nothing
        strQuery = "select * from dbo.Fv_BloqCupos_AsesorEmision where int_dni = @dni"
        Dim adaptador As New SqlDataAdapter(strQuery, _str_Conexion)
        adaptador.SelectCommand.Parameters.AddWithValue("@dni", Session("User_CI").ToString)
        Dim tablaResult As New DataTable

        Try

            adaptador.Fill(tablaResult)

            If tablaResult.Rows.Count > 0 Then

                Return True

            Else

                Return False

            End If

        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Looks up a billing code and fills the client panel. The WHERE strips leading zeros from
    ''' CXC01 before comparing: zeros become spaces, LTRIM drops the leading ones, and the remaining
    ''' spaces turn back into zeros. So 001020 becomes 1020 and matches the code 1020, while an
    ''' entered code with leading zeros would not match. TOP(1) takes one match.
    ''' </summary>
    Sub Consulta_CodFacturacion(strCodigo As String)
        Dim strQuery As String = Nothing
        strQuery = "select top(1) CXC01,CXC02,CXC03,CXC04,CXC06 from SIPRODATA.dbo.CXCA01 where replace(ltrim(replace(CXC01,'0',' ')),' ','0') = @codigo"
        Dim adaptador As New SqlDataAdapter(strQuery, _str_Conexion)
        adaptador.SelectCommand.Parameters.AddWithValue("@codigo", strCodigo)
        Dim tablaResult As New DataTable

        Try

            adaptador.Fill(tablaResult)

            If tablaResult.Rows.Count > 0 Then

                dv_infoFactID.Visible = True

                ' Column 0 is assigned as it is, and the other columns show a single space when
                ' NULL.
                Me.codClienteID.InnerText = tablaResult.Rows(0).Item(0)
                Me.nombreClienteID.InnerText = If(tablaResult.Rows(0).Item(1) Is DBNull.Value, " ", CStr(tablaResult.Rows(0).Item(1)))
                Me.rifClienteID.InnerText = If(tablaResult.Rows(0).Item(2) Is DBNull.Value, " ", CStr(tablaResult.Rows(0).Item(2)))
                Me.nitClienteID.InnerText = If(tablaResult.Rows(0).Item(3) Is DBNull.Value, " ", CStr(tablaResult.Rows(0).Item(3)))
                Me.direcClienteID.InnerText = If(tablaResult.Rows(0).Item(4) Is DBNull.Value, " ", CStr(tablaResult.Rows(0).Item(4)))

            Else

                ' No match, or an error below, hides the client panel.
                dv_infoFactID.Visible = False

            End If

        Catch ex As Exception
            dv_infoFactID.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Handles the verCodFact command, where CommandArgument is taken as the row index and that
    ''' row's billing-code box is looked up.
    ''' </summary>
    Protected Sub grvCupoPaxID_RowCommand(sender As Object, e As GridViewCommandEventArgs)

        If e.CommandName = "verCodFact" Then

            Dim rowIndex As Integer = 0
            rowIndex = Convert.ToInt32(e.CommandArgument)


            'Pax Ida
            If ViewState("CurrentTable") IsNot Nothing Then

                Dim dtCurrentTable As DataTable = CType(ViewState("CurrentTable"), DataTable)
                Dim drCurrentRow As DataRow = Nothing
                If (dtCurrentTable.Rows.Count > 0) Then

                    Dim txtCodFact As TextBox

                    txtCodFact = CType(grvCupoPaxID.Rows(rowIndex).Cells(6).FindControl("txtCodFactuID"), TextBox)

                    Consulta_CodFacturacion(txtCodFact.Text)

                End If

            End If
        End If
    End Sub


End Class
