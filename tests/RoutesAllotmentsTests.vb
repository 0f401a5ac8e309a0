Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Routes (confg_ruta.aspx) and allotments per locator (RsvConfig.aspx).</summary>
Public Class RoutesAllotmentsTests

    ''' <summary>
    ''' Appends the time to the millisecond, for example "QA 140307250", so runs at different
    ''' moments use different keys.
    ''' </summary>
    Private Shared Function Unique(prefix As String) As String
        Return prefix & Date.Now.ToString("HHmmssfff")
    End Function

    Private Shared Function Page(path As String) As WebSession
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        web.Get(path)
        Return web
    End Function

    ''' <summary>The option values of a drop-down list.</summary>
    Private Shared Function Options(web As WebSession, id As String) As List(Of String)
        ' Finds the select by its id attribute and returns the values of its options. It returns
        ' an empty list when the page has no such list.
        Dim list = Regex.Match(web.Html, "<select\b[^>]*\bid=""" & id & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Matches(list, "value=""([^""]*)""").Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    Private Shared Function RouteForm(ruta As String, salida As String) As Dictionary(Of String, String)
        Return WebSession.Fields("inpRtSiglaID", ruta, "inpRtDescrpID", "Prueba", "inpRtHoraSdaID", salida, "inpRtHoraLledaID", "09:15",
                 "inpRtVueloID", "QA1", "lst_laID", "2", "lstMoneda", "2")
    End Function

    <Fact>
    Public Sub RegisteredRouteShowsInTheGridAndInTheReservationPagesRouteLists()
        Dim ruta = Unique("QA ")
        Dim web = Page("/BloqueoCupos/confg_ruta.aspx")
        Try
            web.PostBack("btn_regRutaID", RouteForm(ruta, "08:00"))
            Dim row = Db.Rows("select id_ruta, str_registro from dbo.fv_blqcupos_rutas where str_ruta = $1", ruta).Single()
            ' The route row stores the user's login id as its registrant.
            Assert.Equal("10000001", CStr(row(1)))
            Assert.EndsWith("/BloqueoCupos/confg_ruta.aspx", web.Url.AbsolutePath)
            ' The grid row lists id, route, description, departure and arrival times, flight,
            ' airline name, currency and the active flag in that order.
            Assert.Contains($"<td>{row(0)}</td><td>{ruta}</td><td>Prueba</td><td>08:00</td><td>09:15</td><td>QA1</td><td>Vuelos del Sur</td><td>USD</td><td>SI</td>", web.Html)

            web.Get("RegReserva.aspx")
            Assert.Contains(ruta, Options(web, "lst_rutaID"))
            web.Get("RsvConfig.aspx")
            ' The new route is in currency 2, so the allotment page must be switched to that
            ' currency before the route appears. Its option text is the route followed by its
            ' times.
            web.PostBack("rbtn_monedaID", WebSession.Fields("rbtn_monedaID", "2"))
            Assert.Contains($"<option value=""{row(0)}"">{ruta} 08:00-09:15</option>", web.Html)
        Finally
            ' Removes the route even after a failed assertion.
            Db.Rows("delete from dbo.fv_blqcupos_rutas where str_ruta = $1", ruta)
        End Try
    End Sub

    <Theory>
    <InlineData("08:00 de la mañana", "2", "Contacte al administrador del sistema.")>
    <InlineData("08:00", "Seleccione la aerolinea", "Debe seleccionar una línea aérea.")>
    Public Sub FailedRouteInsertReopensTheFormTabWithItsMessage(salida As String, aerolinea As String, message As String)
        Dim ruta = Unique("QA ")
        Dim web = Page("/BloqueoCupos/confg_ruta.aspx")
        ' str_hora_salida holds at most 10 characters, so the INSERT fails.
        Dim form = RouteForm(ruta, salida)
        ' The second case replaces the airline with the list's placeholder.
        form("lst_laID") = aerolinea
        web.PostBack("btn_regRutaID", form)
        Assert.Equal(message, web.TextOf("lbl_errorID"))
        ' A failed insert reopens the form tab (settings) and leaves the grid tab (activity)
        ' inactive.
        Assert.Contains("id=""settings"" class=""tab-pane active""", web.Html)
        Assert.Contains("id=""activity"" class=""tab-pane""", web.Html)
        ' The form keeps what was typed, so the user can correct it and send it again.
        Assert.Equal(ruta, web.ValueOf("inpRtSiglaID"))
        Assert.Equal(0L, CLng(Db.Scalar("select count(*) from dbo.fv_blqcupos_rutas where str_ruta = $1", ruta)))
    End Sub

    <Fact>
    Public Sub CurrencyListsItsRoutesAndARouteGivesItsFare()
        Dim web = Page("/BloqueoCupos/RsvConfig.aspx")
        ' A browser posts back on a change only where the markup asks for it.
        Assert.Contains("__doPostBack(\&#39;rbtn_monedaID_1", web.Html)
        Assert.Contains("__doPostBack(\&#39;lst_rutaID", web.Html)
        ' The page opens in currency 1, whose route list includes 66 and 67 but not 68.
        Dim bsf = Options(web, "lst_rutaID")
        Assert.Contains("66", bsf)
        Assert.Contains("67", bsf)
        Assert.DoesNotContain("68", bsf)
        Assert.DoesNotContain("2", bsf) ' currency 1 and active, but id_ruta is not above 65

        web.PostBack("rbtn_monedaID", WebSession.Fields("rbtn_monedaID", "2"))
        Dim usd = Options(web, "lst_rutaID")
        Assert.Contains("68", usd)
        Assert.Contains("69", usd)
        Assert.DoesNotContain("66", usd)

        ' Choosing route 69 fills the fare box with that route's fare.
        web.PostBack("lst_rutaID", WebSession.Fields("lst_rutaID", "69"))
        Assert.Equal("120.50", web.ValueOf("inp_tarifaID"))
    End Sub

    ''' <summary>Route 66 (currency 1, fare 85) with IVA 10, tax 5, commission 10 % and the given fee.</summary>
    Private Shared Function Allotment(loc As String, cupos As String, fee As String, Optional field As String = Nothing, Optional value As String = Nothing) As WebSession
        Dim web = Page("/BloqueoCupos/RsvConfig.aspx")
        ' Route 66 is chosen first, so the fare and the other figures rest on it.
        web.PostBack("lst_rutaID", WebSession.Fields("lst_rutaID", "66"))
        ' The date is 300 days ahead and written with the invariant culture, so the separators are
        ' always "/".
        Dim form = WebSession.Fields("inpLocalizadorID", loc, "inp_cuposID", cupos, "lst_laID", "2", "inp_vueloID", "VS205",
                     "txt_fechaID", Date.Today.AddDays(300).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture),
                     "txt_ivaTKtID", "10", "txt_taxTktID", "5", "txt_porcCmsnID", "10", "txt_servFeeID", fee)
        ' The fee is posted on its own first, which computes the invoice figures. With an empty
        ' fee they are never computed, and SaveRefusals expects the zero-total refusal.
        If fee <> "" Then web.PostBack("txt_servFeeID", form)
        ' A route change is posted after the fee, to check that the total is computed again from
        ' the new fare.
        If field = "lst_rutaID" Then web.PostBack("lst_rutaID", WebSession.Fields(field, value))
        ' The refused field also goes into the saved form, so the save itself sees the value under
        ' test.
        If field IsNot Nothing Then form(field) = value
        web.PostBack("btn_RegGuardarID", form)
        Return web
    End Function

    <Fact>
    Public Sub ServiceFeeBeforeTheOtherFiguresAndARouteChangedAfterItGiveTheSavedTotal()
        Dim web = Page("/BloqueoCupos/RsvConfig.aspx")
        web.PostBack("lst_rutaID", WebSession.Fields("lst_rutaID", "66"))
        web.PostBack("txt_servFeeID", WebSession.Fields("txt_servFeeID", "50"))
        ' With only the fee entered and IVA, tax and commission still empty, the total is already
        ' 141.00.
        Assert.Equal("141.00", web.TextOf("lblClnt_TotalFactID"))

        Dim loc = Unique("QA")
        ' The test's own active route in currency 1 and airline 2, with a fare of 100, so it is
        ' offered alongside route 66.
        Dim ruta = CInt(Db.Scalar("insert into dbo.fv_blqcupos_rutas (str_ruta, str_hora_salida, str_hora_llegada, bit_activo, int_la, int_moneda, dc_tarifa) values ('QA CCS', '07:00', '08:00', true, 2, 1, 100.00) returning id_ruta"))
        Try
            ' Fare 100 with IVA 10, tax 5, commission 10 % and fee 50 invoices 184.18 (fare 85 gave 167.20).
            Assert.Equal("El registro fue guardado.", Allotment(loc, "7", "50", "lst_rutaID", CStr(ruta)).TextOf("lbl_RegOkID"))
            ' total_ftu is stored as text, so the saved figure is compared as "184.18".
            Assert.Equal("184.18", CStr(Db.Scalar("select total_ftu from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1", loc)))
        Finally
            Db.Rows("delete from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1", loc)
            Db.Rows("delete from dbo.fv_blqcupos_rutas where id_ruta = $1", ruta)
        End Try
    End Sub

    <Fact>
    Public Sub ServiceFeeGivesTheInvoiceFigures()
        Dim web = Page("/BloqueoCupos/RsvConfig.aspx")
        Assert.Contains("__doPostBack(\&#39;txt_servFeeID", web.Html)
        web.PostBack("lst_rutaID", WebSession.Fields("lst_rutaID", "66"))
        ' All seven figures below come from this single postback of the fee box, which also
        ' carries the other three inputs.
        web.PostBack("txt_servFeeID", WebSession.Fields("txt_ivaTKtID", "10", "txt_taxTktID", "5", "txt_porcCmsnID", "10", "txt_servFeeID", "50"))
        Assert.Equal("85.00", web.TextOf("lblClnt_TarifaID"))
        Assert.Equal("10.00", web.TextOf("lblProv_ComsnID"))
        Assert.Equal("1.20", web.TextOf("lblProv_IvaComsnID"))
        Assert.Equal("111.20", web.TextOf("lblClnt_TotalTfaID"))
        Assert.Equal("100.00", web.TextOf("lblProv_TotalPagarID"))
        Assert.Equal("6.00", web.TextOf("lblClnt_IvaServfeeID"))
        Assert.Equal("167.20", web.TextOf("lblClnt_TotalFactID"))
    End Sub

    <Fact>
    Public Sub SavedAllotmentHasItsSeatsRemaining()
        Dim loc = Unique("QA")
        Try
            Dim web = Allotment(loc, "7", "50")
            Assert.Equal("El registro fue guardado.", web.TextOf("lbl_RegOkID"))
            Dim row = Db.Rows("select int_cupos, int_cuposrest, id_ruta, int_moneda, total_ftu, dt_fecreserva, str_registro from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1", loc).Single()
            Assert.Equal(New Object() {7, 7, 66, 1, "167.20", Date.Today.AddDays(300), "Ana Pérez"}, row)
        Finally
            Db.Rows("delete from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1", loc)
        End Try
    End Sub

    <Theory>
    <InlineData("", "7", "50", "Debe llenar el localizador.")>
    <InlineData("new", "0", "50", "Debe llenar el localizador.")>
    <InlineData("QVA101", "7", "50", "El localizador ya tiene cupos registrados.")>
    <InlineData("new", "7", "", "El monto de la Factura del Cliente, no puede quedar en 0.00")>
    <InlineData("new", "", "50", "Debe llenar el localizador.")>
    <InlineData("new", "7", "50", "Debe seleccionar una línea aérea.", "lst_laID", "Seleccione la aerolinea")>
    <InlineData("new", "7", "50", "Debe seleccionar una ruta.", "lst_rutaID", "Seleccione la ruta")>
    <InlineData("new", "7", "50", "Debe elegir una fecha de reserva.", "txt_fechaID", "")>
    Public Sub SaveRefusals(loc As String, cupos As String, fee As String, message As String, Optional field As String = Nothing, Optional value As String = Nothing)
        ' "new" becomes a fresh locator, while "QVA101" is a seeded locator that already has
        ' seats.
        If loc = "new" Then loc = Unique("QA")
        Const count = "select count(*) from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1"
        ' The count is taken before the save, because a locator that already has rows does not
        ' start at zero.
        Dim before = CLng(Db.Scalar(count, loc))
        Dim web = Allotment(loc, cupos, fee, field, value)
        Assert.Equal(message, web.TextOf("lbl_errorID"))
        ' A refused save shows no success label.
        Assert.Null(web.TextOf("lbl_RegOkID"))
        Assert.Equal(before, CLng(Db.Scalar(count, loc)))
    End Sub

End Class
