' Registers seat blocks against a booking locator, together with the fare and invoice figures
' computed for them. Page_Load admits only sessions flagged as logged in, then fills the airline
' list and the route list for the selected currency. Changing the currency reloads the routes,
' picking a route loads its fare, and editing the service fee runs FTU_Calculos. FTU_Calculos
' writes every computed figure into labels and cells on the page. The save handler validates the
' form and rejects a locator that already has rows. It also requires the computed client invoice
' total label to differ from 0.00, so the figures must be computed before a row can be inserted.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.Mail
''' <summary>
''' Every query in the class opens its own SqlDataAdapter on the connection string _str_Conexion.
''' </summary>
Public Class RsvConfig
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A session whose bitLogin value is not True, including one where it was never set, is
        ' redirected to the login page.
        If Session("bitLogin") = True Then

            ' The lists are filled only on the first request, so a postback does not rebuild them
            ' and the user's choices are kept.
            If Not Page.IsPostBack Then
                ListarLineasAereas()
                ' The first route list matches whatever currency the radio list selects when the
                ' page is first built.
                ListarRutas(rbtn_monedaID.SelectedValue)
            End If
        Else
            Response.Redirect("../login.aspx")
        End If

    End Sub

    Sub ListarLineasAereas()
        Dim strQuery As String = Nothing
        Dim sdaLineas As SqlClient.SqlDataAdapter
        Dim dtLineas As DataTable
        strQuery = "select * from dbo.Fv_BlqCupos_Aerolineas"

        sdaLineas = New SqlClient.SqlDataAdapter(strQuery, _str_Conexion)
        dtLineas = New DataTable
        Try
            sdaLineas.Fill(dtLineas)
            If dtLineas.Rows.Count > 0 Then

                lst_laID.DataSource = dtLineas
                lst_laID.DataMember = "dbo.Fv_BlqCupos_Aerolineas"
                lst_laID.DataValueField = "id_la"
                lst_laID.DataTextField = "str_descripcion"
                lst_laID.DataBind()
                ' Inserting a plain string gives the placeholder the same text and value. Because
                ' it is non-numeric, Integer.TryParse in the save handler yields 0 while it is
                ' selected, and that case is refused.
                lst_laID.Items.Insert(0, "Seleccione la aerolinea")
            Else
                dtLineas = Nothing
                ' A failed query is swallowed, which leaves the list without items or message.
                lst_laID.Items.Insert(0, "No hay datos")

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Builds display text such as "ABC 08:00-10:00" from the route, departure and arrival columns,
    ''' while the value stays id_ruta. Only active routes of the given currency whose id is above 65
    ''' are listed, sorted by route.
    ''' </summary>
    Sub ListarRutas(ByVal intTipoMoneda As Integer)
        Dim strQuery As String = Nothing
        Dim sdaRutas As SqlClient.SqlDataAdapter
        Dim dtRutas As DataTable
        strQuery = "select id_ruta, str_ruta + ' ' + str_hora_salida + '-' + str_hora_llegada as ruta, str_ruta from dbo.Fv_BlqCupos_Rutas where bit_activo = 1 and int_moneda = " & intTipoMoneda & " and id_ruta > 65  order by str_ruta asc "
        sdaRutas = New SqlClient.SqlDataAdapter(strQuery, _str_Conexion)
        dtRutas = New DataTable
        Try
            sdaRutas.Fill(dtRutas)
            If dtRutas.Rows.Count > 0 Then

                lst_rutaID.DataSource = dtRutas
                lst_rutaID.DataMember = "dbo.Fv_BlqCupos_Rutas"
                lst_rutaID.DataValueField = "id_ruta"
                lst_rutaID.DataTextField = "ruta"
                lst_rutaID.DataBind()
                lst_rutaID.Items.Insert(0, "Seleccione la ruta")
            Else
                dtRutas = Nothing
                ' DataBind replaces the items in the success branch, but this branch binds
                ' nothing, so the routes of the previous currency are cleared here by hand.
                lst_rutaID.Items.Clear()
                lst_rutaID.Items.Insert(0, "No hay datos")

            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Returns True when the locator in inpLocalizadorID already has rows in the per-locator table.
    ''' A query error also returns True, so the save is refused rather than risking a duplicate. It
    ''' hides both message panels as a side effect.
    ''' </summary>
    Function VerificarLocalizador() As Boolean

        Dim strLocalizador As String = Nothing


        Dim strQuery As String = Nothing
        Dim sdaReg As SqlClient.SqlDataAdapter
        Dim dtRegs As DataTable
        Dim intCupos As Integer = 0

        VerificarLocalizador = False
        dv_errorID.Visible = False
        dv_regOkID.Visible = False
        strLocalizador = inpLocalizadorID.Value

        intCupos = inp_cuposID.Value

        strQuery = Nothing

        strQuery = "select * from dbo.Fv_BloqCupos_CuposxLocalizador where str_localizador = @localizador"
        sdaReg = New SqlClient.SqlDataAdapter(strQuery, _str_Conexion)
        ' A Nothing value is sent as an empty string, which matches only rows whose locator is
        ' empty.
        sdaReg.SelectCommand.Parameters.AddWithValue("@localizador", If(strLocalizador, ""))

        dtRegs = New DataTable
        Try
            sdaReg.Fill(dtRegs)

            If dtRegs.Rows.Count > 0 Then
                Return True

            Else
                Return False

            End If
        Catch ex As Exception
            Return True
        End Try


    End Function


    Private Sub btn_RegGuardarID_ServerClick(sender As Object, e As EventArgs) Handles btn_RegGuardarID.ServerClick

        Dim strLocalizador As String = Nothing

        Dim intCupos As Integer = 0
        Dim dtFechaRes As Date
        Dim intLA As Integer = 0
        Dim strVuelo As String = Nothing
        Dim intRuta As Integer = 0
        Dim intMoneda As Integer = 0
        dtFechaRes = Nothing
        Dim blRegOk As Boolean = False
        Dim intRegOk As Integer = 0


        strLocalizador = inpLocalizadorID.Value
        ' Empty fields and the lists' placeholders leave 0 (or no date), which the checks below refuse.
        Integer.TryParse(inp_cuposID.Value, intCupos)

        ' When parsing fails the date keeps Nothing (DateTime.MinValue), which the date check
        ' below catches.
        Date.TryParse(txt_fechaID.Text, dtFechaRes)
        Integer.TryParse(lst_laID.SelectedValue, intLA)
        strVuelo = inp_vueloID.Value
        Integer.TryParse(lst_rutaID.SelectedValue, intRuta)
        ' This value is later compared against Tipo_Moneda.Nacional and Tipo_Moneda.Internacional
        ' to choose which total is stored.
        intMoneda = rbtn_monedaID.SelectedValue

        ' The checks run in order and stop at the first failure, which shows its message in the
        ' error panel. Nothing is saved until every check passes.
        If strLocalizador Is Nothing Or strLocalizador = "" Then
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe llenar el localizador."


        ElseIf intCupos = Nothing Or intCupos = 0 Then
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe llenar el localizador."
        ElseIf intMoneda = 0 Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe seleccionar el tipo de moneda."

        ElseIf intLA = 0 Then
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe seleccionar una línea aérea."

        ElseIf intRuta = 0 Then
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe seleccionar una ruta."

        ElseIf dtFechaRes = Nothing Then
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe elegir una fecha de reserva."

        ElseIf VerificarLocalizador() = True Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "El localizador ya tiene cupos registrados."

        ElseIf lblClnt_TotalFactID.InnerText = "0.00" Then

            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "El monto de la Factura del Cliente, no puede quedar en 0.00"

        Else
            dv_errorID.Visible = False
            Dim strQuery As String = Nothing
            Dim strRegistro As String = Nothing
            Dim strTotalFtu As String = Nothing

            ' For national currency the stored invoice total is the computed client invoice total.
            If intMoneda = Tipo_Moneda.Nacional Then

                strQuery = "insert into dbo.Fv_BloqCupos_CuposxLocalizador(str_localizador,int_cupos,dt_fecReg,str_registro,int_cuposRest,int_la,dt_fecReserva,str_vuelo,id_ruta,int_moneda,comision,iva_tkt,tax_tkt,service_fee,tarifa,total_ftu,Activo)values(@localizador,@cupos,@fecReg,@registro,@cuposRest,@la,@fecReserva,@vuelo,@ruta,@moneda,@comision,@ivaTkt,@taxTkt,@serviceFee,@tarifa,@totalFtu,1) "
                strRegistro = Session("user_nombre").ToString
                strTotalFtu = lblClnt_TotalFactID.InnerText

            End If

            If intMoneda = Tipo_Moneda.Internacional Then
                strQuery = "insert into dbo.Fv_BloqCupos_CuposxLocalizador(str_localizador,int_cupos,dt_fecReg,str_registro,int_cuposRest,int_la,dt_fecReserva,str_vuelo,id_ruta,int_moneda,comision,iva_tkt,tax_tkt,service_fee,tarifa,total_ftu,Activo)values(@localizador,@cupos,@fecReg,@registro,@cuposRest,@la,@fecReserva,@vuelo,@ruta,@moneda,@comision,@ivaTkt,@taxTkt,@serviceFee,@tarifa,@totalFtu,1) "
                strRegistro = Session("user_nombre").ToString
                ' For international currency the stored invoice total is the raw fare field
                ' instead of the computed figure.
                strTotalFtu = inp_tarifaID.Value
            End If

            Dim sdaReg As SqlClient.SqlDataAdapter
            Dim dtRegs As DataTable
            sdaReg = New SqlClient.SqlDataAdapter(strQuery, _str_Conexion)
            With sdaReg.SelectCommand.Parameters
                .AddWithValue("@localizador", strLocalizador)
                ' Seat counts and dates are passed as strings, and SQL Server converts them to the
                ' column types.
                .AddWithValue("@cupos", CStr(intCupos))
                .AddWithValue("@fecReg", CStr(Date.Today))
                .AddWithValue("@registro", If(strRegistro, ""))
                ' The remaining seat count starts equal to the registered count.
                .AddWithValue("@cuposRest", CStr(intCupos))
                .AddWithValue("@la", intLA)
                .AddWithValue("@fecReserva", CStr(dtFechaRes))
                .AddWithValue("@vuelo", If(strVuelo, ""))
                .AddWithValue("@ruta", intRuta)
                .AddWithValue("@moneda", intMoneda)
                .AddWithValue("@comision", If(txt_porcCmsnID.Value, ""))
                .AddWithValue("@ivaTkt", If(txt_ivaTKtID.Value, ""))
                .AddWithValue("@taxTkt", If(txt_taxTktID.Value, ""))
                .AddWithValue("@serviceFee", If(txt_servFeeID.Text, ""))
                .AddWithValue("@tarifa", If(inp_tarifaID.Value, ""))
                .AddWithValue("@totalFtu", If(strTotalFtu, ""))
            End With

            dtRegs = New DataTable
            Try
                ' Fill executes the INSERT; no rows come back, and success is reported whenever no
                ' exception is raised.
                sdaReg.Fill(dtRegs)
                dv_regOkID.Visible = True
                lbl_RegOkID.Text = "El registro fue guardado."

            Catch ex As Exception
                dv_regOkID.Visible = False
                dv_errorID.Visible = True
                lbl_errorID.Text = "Contacte al administrador del sistema."

            End Try
        End If


    End Sub

    ''' <summary>
    ''' Copies the selected route's active fare into inp_tarifaID, replacing a decimal comma with a
    ''' dot (150,50 becomes 150.50). An unknown or inactive route sets 0.00. A placeholder value
    ''' makes the query fail, and that failure leaves the field unchanged.
    ''' </summary>
    Sub LlenarTarifa()

        Dim strQuery As String = Nothing
        Dim sdaTarifa As SqlClient.SqlDataAdapter
        Dim dtTarifa As DataTable
        strQuery = "select dc_tarifa from dbo.Fv_BlqCupos_Rutas where id_ruta = @ruta and bit_activo = 1 "
        sdaTarifa = New SqlClient.SqlDataAdapter(strQuery, _str_Conexion)
        sdaTarifa.SelectCommand.Parameters.AddWithValue("@ruta", If(lst_rutaID.SelectedValue, ""))
        dtTarifa = New DataTable
        Try
            sdaTarifa.Fill(dtTarifa)
            If dtTarifa.Rows.Count > 0 Then
                inp_tarifaID.Value = Replace(dtTarifa.Rows(0)(0).ToString, ",", ".")

            Else
                dtTarifa = Nothing
                inp_tarifaID.Value = "0.00"
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Recomputes every client, provider and commission figure from the form inputs and writes them
    ''' to the labels and cells. It runs when the service fee text changes, and when the route
    ''' changes once the figures have been computed.
    ''' </summary>
    Sub FTU_Calculos()
        ' An empty input field counts as 0; FormatNumber rejects other non-numeric text with an
        ' exception, and nothing here catches it.
        Dim dblTarifa As Double = FormatNumber(If(inp_tarifaID.Value = "", "0", inp_tarifaID.Value), 2)
        ' The provider net column repeats the fare, ticket IVA and ticket tax as entered, rounded
        ' to two decimals. The example below uses fare 85, IVA 12, tax 10, commission 10 and fee
        ' 20.
        tdTfaTkt_MntNtProvID.InnerText = FormatNumber(dblTarifa, 2)
        Dim dblIvaTkt As Double = FormatNumber(If(txt_ivaTKtID.Value = "", "0", txt_ivaTKtID.Value), 2)
        tdIvaTkt_MntNtProvID.InnerText = FormatNumber(dblIvaTkt, 2)
        Dim dblTaxTkt As Double = FormatNumber(If(txt_taxTktID.Value = "", "0", txt_taxTktID.Value), 2)
        tdTaxTkt_MntNtProvID.InnerText = FormatNumber(dblTaxTkt, 2)
        ' The commission is entered as a percentage, so 10 means 10%.
        Dim dblComsn As Double = FormatNumber(If(txt_porcCmsnID.Value = "", "0", txt_porcCmsnID.Value), 2)
        Dim dblTfaFact As Double = 0
        dblTfaFact = dblTarifa
        lblClnt_TarifaID.InnerText = FormatNumber(dblTfaFact, 2)
        Dim dblIvaFact As Double = 0
        dblIvaFact = dblIvaTkt
        lblClnt_IvaID.InnerText = FormatNumber(dblIvaFact, 2)
        Dim dblServFeeFact As Double = FormatNumber(If(txt_servFeeID.Text = "", "0", txt_servFeeID.Text), 2)
        lblClnt_ServFeeID.InnerText = FormatNumber(dblServFeeFact, 2)
        Dim dblIvaServiceFact As Double = 0R
        ' The service fee IVA is the fee times _Iva_ServFee/100; with a rate of 12, a fee of 20
        ' gives 2.40.
        dblIvaServiceFact = dblServFeeFact * (_Iva_ServFee / 100)
        lblClnt_IvaServfeeID.InnerText = FormatNumber(dblIvaServiceFact, 2)
        Dim dblTotServs As Double = 0R
        ' Fare plus ticket IVA plus tax gives 85 + 12 + 10 = 107.00.
        dblTotServs = dblTarifa + dblIvaTkt + dblTaxTkt
        tdTtlServ_MntNtProvID.InnerText = FormatNumber(dblTotServs, 2)
        Dim dblTtlProv As Double = 0
        dblTtlProv = dblTotServs
        tdTtlProv_MntNtProvID.InnerText = FormatNumber(dblTtlProv, 2)
        Dim dblTfaTktComisns As Double = 0R
        ' The commission column grosses the fare up by dividing by 0.85, so 85 becomes 100.00.
        dblTfaTktComisns = dblTarifa / 0.85
        tdTfaTkt_ComsID.InnerText = FormatNumber(dblTfaTktComisns, 2)
        Dim dblTtlServsComsn As Double = 0
        dblTtlServsComsn = dblTfaTktComisns
        tdTtlServ_ComsID.InnerText = FormatNumber(dblTtlServsComsn, 2)
        Dim dblTtlProvCmsn As Double = 0
        dblTtlProvCmsn = dblTtlServsComsn
        tdTtlProv_ComsID.InnerText = FormatNumber(dblTtlProvCmsn, 2)
        Dim dblProvMontoNt As Double = 0
        dblProvMontoNt = dblTarifa
        lblProv_MontoNtID.InnerText = FormatNumber(dblProvMontoNt, 2)
        Dim dblProvMontoCmsn As Double = 0R
        ' The commission amount is the grossed-up figure times the percentage: 100 × 10% = 10.00.
        dblProvMontoCmsn = dblTtlServsComsn * (dblComsn / 100)
        lblProv_ComsnID.InnerText = FormatNumber(dblProvMontoCmsn, 2)
        Dim dblProvIvaCmsn As Double = 0
        ' The IVA on that commission is 10.00 × 0.12 = 1.20.
        dblProvIvaCmsn = dblProvMontoCmsn * 0.12
        lblProv_IvaComsnID.InnerText = FormatNumber(dblProvIvaCmsn, 2)
        Dim dblProvMontoBrto As Double = 0
        ' The provider gross amount is 85 + 10.00 + 1.20 = 96.20.
        dblProvMontoBrto = dblProvMontoNt + dblProvMontoCmsn + dblProvIvaCmsn
        lblProv_MontoBrtID.InnerText = FormatNumber(dblProvMontoBrto, 2)
        Dim dblProvTaxCms As Double = 0
        ' The tax-and-commission line adds the ticket tax: 10 + 10.00 + 1.20 = 21.20.
        dblProvTaxCms = dblTaxTkt + dblProvMontoCmsn + dblProvIvaCmsn
        lblClnt_TaxCmsID.InnerText = FormatNumber(dblProvTaxCms, 2)
        Dim dblProvTotalTfa As Double = 0
        ' The client fare total is 85 + 12 + 21.20 = 118.20.
        dblProvTotalTfa = dblTfaFact + dblIvaFact + dblProvTaxCms
        lblClnt_TotalTfaID.InnerText = FormatNumber(dblProvTotalTfa, 2)
        Dim dblProvTotalSerFee As Double = 0
        dblProvTotalSerFee = dblServFeeFact + dblIvaServiceFact
        lblClnt_TotalServFeeID.InnerText = FormatNumber(dblProvTotalSerFee, 2)
        Dim dblProvTotalFact As Double = 0
        ' The client invoice total is the fare total plus the service fee total; the save handler
        ' checks this label.
        dblProvTotalFact = dblProvTotalTfa + dblProvTotalSerFee
        lblClnt_TotalFactID.InnerText = FormatNumber(dblProvTotalFact, 2)
        Dim dblProvTotalPagar As Double = 0
        ' Subtracting the commission and its IVA again gives 118.20 − 10.00 − 1.20 = 107.00, which
        ' equals the services total.
        dblProvTotalPagar = dblProvTotalTfa - dblProvMontoCmsn - dblProvIvaCmsn
        lblProv_TotalPagarID.InnerText = FormatNumber(dblProvTotalPagar, 2)
        Dim dblMontoFlas As Double = 0
        ' Multiplying by 0 makes this share 0.00 in every case.
        dblMontoFlas = dblTtlProvCmsn * 0
        lblComs_MontoFlasID.InnerText = FormatNumber(dblMontoFlas, 2)
        Dim dblMontoQv As Double = 0
        ' This share is 1% of the grossed-up figure, so 100.00 gives 1.00.
        dblMontoQv = dblTtlServsComsn * 0.01
        lblComs_ProdctID.InnerText = FormatNumber(dblMontoQv, 2)
        Dim dblMontoTotalComsnID As Double = 0
        dblMontoTotalComsnID = dblProvMontoCmsn
        lblComs_TotalID.InnerText = FormatNumber(dblMontoTotalComsnID, 2)
        Dim dblMontoComsSabre As Double = 0R
        ' The remainder is the total commission minus the two shares: 10.00 − 0 − 1.00 = 9.00.
        dblMontoComsSabre = dblMontoTotalComsnID - dblMontoFlas - dblMontoQv
        lblComs_MontoQvID.InnerText = FormatNumber(dblMontoComsSabre, 2)

    End Sub


    Private Sub lst_rutaID_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lst_rutaID.SelectedIndexChanged
        ' Picking a route fills in its fare, and recomputes the totals if they were computed for
        ' the previous fare.
        LlenarTarifa()
        If lblClnt_TotalFactID.InnerText <> "0.00" Then FTU_Calculos()
    End Sub

    Private Sub rbtn_monedaID_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rbtn_monedaID.SelectedIndexChanged
        ' The fare field and the computed figures keep their values until a new route is picked.
        ListarRutas(rbtn_monedaID.SelectedValue)
    End Sub

    Private Sub txt_servFeeID_TextChanged(sender As Object, e As EventArgs) Handles txt_servFeeID.TextChanged
        ' Changes to the fare, IVA, tax or commission fields show up only when this handler or a
        ' route change runs the computation again.
        FTU_Calculos()
    End Sub
End Class
