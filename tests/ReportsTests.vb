Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

Public Class ReportsTests

    ''' <summary>The data rows of the page's grid, each as its decoded cell texts.</summary>
    Private Shared Function GridRows(html As String) As List(Of String())
        ' Data rows are the `<tr>` elements whose first child is a `<td>`, so header rows built
        ' from `<th>` are skipped. Singleline lets `.*?` cross line breaks while stopping at the
        ' nearest `</tr>` or `</td>`. Each cell is HTML-decoded and trimmed, so it compares with
        ' plain text such as "Gómez". A page without data rows gives an empty list.
        Return Regex.Matches(html, "<tr>\s*(<td>.*?)</tr>", RegexOptions.Singleline).
            Select(Function(r) Regex.Matches(r.Groups(1).Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).
                Select(Function(c) WebUtility.HtmlDecode(c.Groups(1).Value).Trim()).ToArray()).ToList()
    End Function

    ''' <summary>Set-up: a reservation row as the reservation page writes it; returns its id.</summary>
    Private Shared Function NewReservation(locator As String) As Integer
        ' The reservation uses flight AC110, route 'CCS PTY', one seat taken and a fare of 85, 20
        ' days ahead. The returning clause makes the insert give back the new id_reserva.
        Return CInt(Db.Scalar("insert into dbo.fv_bloqcupos_reservas (str_nrolocalizador, str_nrovuelo, str_aerolinea, str_ruta, int_cupostomados, int_cuposasignados, dt_fecreg, dt_fecreserva, id_asesor, str_registro, id_status, str_observaciones, tm_horasalida, tm_horallegada, int_diasrest, dc_tarifa, dc_tarifatotal) " &
                              "values ($1, 'AC110', '1', 'CCS PTY', 1, 8, now(), current_date + 20, '20000001', '20000001', 5, '', '09:30', '11:00', 15, 85, 85) returning id_reserva", locator))
    End Function

    ''' <summary>
    ''' Removes every row the tests add under one locator, including all the reservations that
    ''' ConsultaCupos may have inserted with it.
    ''' </summary>
    Private Shared Sub DeleteReservations(locator As String)
        ' Passenger rows carry their reservation's number, so they are removed before the
        ' reservation rows themselves.
        Db.Rows("delete from dbo.fv_blqcupos_regpaxcupos where str_localizador = $1", locator)
        Db.Rows("delete from dbo.fv_bloqcupos_reservas where str_nrolocalizador = $1", locator)
    End Sub

    <Fact>
    Public Sub IssuedPassengerReportFiltersAndDropsAnAnnulledPassenger()
        ' The `\` operator binds tighter than Mod, so this is milliseconds modulo 10^11. The
        ' locator is "R8" plus at most 11 digits, and differs from one millisecond to the next.
        Dim locator = "R8" & (DateTime.UtcNow.Ticks \ 10000 Mod 100000000000L).ToString()
        ' Milliseconds modulo 10^9 plus 10^9 gives a 10-digit cedula from 1000000000 to
        ' 1999999999, inside Integer range. The reserved passenger's number, one higher, still
        ' fits.
        Dim issued = CInt(DateTime.UtcNow.Ticks \ 10000 Mod 1000000000L) + 1000000000
        Dim reserved = issued + 1
        Dim reservation = NewReservation(locator)
        Try
            For Each pax In {(issued, 3, 2), (reserved, 1, 1)}
                Db.Rows("insert into dbo.fv_blqcupos_regpaxcupos (int_nroreserva, str_apellidos, str_nombres, int_cedula, int_telefono, id_status, dt_fecregistro, str_registro, str_localizador, int_moneda) " &
                        "values ($1, 'Prueba', 'Pax', $2, '04120000000', $3, now(), '20000001', $4, $5)", reservation, pax.Item1, pax.Item2, locator, pax.Item3)
            Next
            Dim web As New WebSession()
            web.LogIn("10000001", "clave1")
            web.Get("/BloqueoCupos/bloq_reportes.aspx")
            ' Posts the report and currency choice, then looks up the two test passengers by their
            ' cedula in cell 1. The result is a two-element array, with Nothing for any passenger
            ' the grid does not list.
            Dim show = Function(report As String, currency As String) As String()()
                           web.PostBack("btnConsultaID", WebSession.Fields("lstReportesID", report, "lstMonedaID", currency))
                           Dim rows = GridRows(web.Html)
                           Return {rows.FirstOrDefault(Function(r) r(1) = issued.ToString()), rows.FirstOrDefault(Function(r) r(1) = reserved.ToString())}
                       End Function

            ' Report 1 with currency 0 lists the issued passenger but not the reserved one.
            Dim found = show("1", "0")
            ' Cells 6 and 7 are left unchecked. Cells 8 to 10 carry the fare, the currency and the
            ' status text.
            Assert.Equal({"Pax Prueba", issued.ToString(), reservation.ToString(), locator, "CCS PTY", "Luis Gómez"}, found(0).Take(6))
            Assert.Equal({"85.00", "USD", "Emitido"}, found(0).Skip(8).Take(3))
            Assert.Null(found(1))
            ' Each case: report, currency, issued USD passenger listed, reserved Bs.F passenger listed.
            For Each c In {("1", "1", False, False), ("1", "2", True, False), ("2", "1", False, True), ("2", "2", True, False), ("2", "0", True, True)}
                found = show(c.Item1, c.Item2)
                ' The tuple is the failure message, so a failing case names itself. For example,
                ' ("1","2",True,False) expects report 1 in currency 2 to list only the issued
                ' passenger.
                Assert.True(c.Item3 = (found(0) IsNot Nothing) AndAlso c.Item4 = (found(1) IsNot Nothing), c.ToString())
            Next

            ' Status 4 marks the issued passenger as annulled. Report 1 then drops the passenger,
            ' while report 2 still lists them with "Anulado" in cell 10.
            Db.Rows("update dbo.fv_blqcupos_regpaxcupos set id_status = 4 where int_cedula = $1", issued)
            Assert.Null(show("1", "2")(0))
            ' The message is only checked when the grid is empty, since other rows in the shared
            ' database may still fill it.
            If GridRows(web.Html).Count = 0 Then Assert.Equal("No hay Registros", web.TextOf("grvBloqEmitidosID"))
            Assert.Equal("Anulado", show("2", "2")(0)(10))
        Finally
            ' Runs even after a failed assertion, so the passengers and the reservation do not
            ' outlive the test.
            DeleteReservations(locator)
        End Try
    End Sub

    <Fact>
    Public Sub UsdSalesReportListsTheFiveTicketsWithTaxAndNet()
        ' A ticket outside the five numbers.
        Db.Rows("insert into siprodata.a_bol002 (bol01, bol03, bol04, bol13, bol14, bol15, bol19, bol28) values ('0370099999', 'OTRO/PAX', 'CCS MIA', 1, 1, 1, 1, 'X') on conflict do nothing")
        ' The extra ticket is inserted with on conflict do nothing, so a row left behind by an
        ' earlier run does not stop the insert.
        Dim web As New WebSession()
        web.LogIn("10000001", "clave1")
        web.Get("/reportes/reportes.aspx")
        ' Before the button is pressed the page shows no data rows.
        Assert.Empty(GridRows(web.Html))
        web.PostBack("btn_ConsultaID")
        ' The extra ticket is removed right after the postback and before any assertion, so a
        ' failure below cannot leave it in the table.
        Db.Rows("delete from siprodata.a_bol002 where bol01 = '0370099999'")
        Dim rows = GridRows(web.Html)
        ' Rows are sorted before comparing, so the grid's own order does not matter. The extra
        ' ticket must not appear among them.
        Assert.Equal({"0370017042", "0370017043", "0370017044", "0370017045", "0370017046"}, rows.Select(Function(r) r(0)).OrderBy(Function(b) b))
        Assert.Equal({"0370017042", "PEREZ/ANA", "CCS MIA", "350.00", "20.00", "0.00", "12.00", "88.00", "CA", "TKTT", "QVA104"}, rows.Single(Function(r) r(0) = "0370017042"))
        Dim last = rows.Single(Function(r) r(0) = "0370017046")
        Assert.Equal({"12.00", "120.50"}, {last(4), last(7)})
    End Sub

    <Fact>
    Public Sub BloqueosShowsACardPerActiveAllotmentOfItsDate()
        Dim locator = "B8" & (DateTime.UtcNow.Ticks \ 10000 Mod 100000000000L).ToString()
        ' An allotment of that date on route 3, which is inactive.
        Db.Rows("insert into dbo.fv_bloqcupos_cuposxlocalizador (str_localizador, int_cupos, dt_fecreg, str_registro, int_cuposrest, int_la, dt_fecreserva, str_vuelo, id_ruta, int_moneda, tarifa, total_ftu) values ($1, 3, now(), 'Ana Pérez', 3, 3, '2018-05-30', 'LA301', 3, 1, 70, '70.00')", locator)
        Try
            ' The expected cards come from the same join restricted to active routes. The test
            ' therefore follows whatever allotments the database holds for that date.
            Dim expected = Db.Rows("select cl.str_localizador, r.str_ruta, cl.int_cuposrest, r.dc_tarifa from dbo.fv_bloqcupos_cuposxlocalizador cl join dbo.fv_blqcupos_rutas r on cl.id_ruta = r.id_ruta where cl.dt_fecreserva = '2018-05-30' and r.bit_activo")
            ' Guards against an empty expectation: the seeded locator QVA050 must be among the
            ' active allotments.
            Assert.Contains(expected, Function(e) CStr(e(0)) = "QVA050")
            Dim web As New WebSession()
            web.LogIn("20000001", "clave2")
            web.Get("/BloqueoCupos/bloqueos.aspx")
            ' Without Singleline each card has to sit on one line of markup.
            Dim cards = Regex.Matches(web.Html, "<li class='list-item'>(.*?)</li>").Select(Function(m) m.Groups(1).Value).ToList()
            Assert.Equal(expected.Count, cards.Count)
            ' The allotment on inactive route 3 must not get a card.
            Assert.DoesNotContain(cards, Function(c) c.Contains(locator))
            For Each e In expected
                ' A card is found by its locator in the top line. Single also fails if two cards
                ' carry the same locator.
                Dim card = cards.Single(Function(c) c.Contains("'list-item-content-line-top'>" & CStr(e(0)) & "<"))
                ' A route such as "CCS PTY" splits into origin and destination, which are the
                ' first two reveal-block labels, followed by "N° Vuelo" and "Cupos".
                Dim route = CStr(e(1)).Split(" "c)
                Assert.Equal({route(0), route(1), "N° Vuelo", "Cupos"}, Regex.Matches(card, "reveal-block'>(.*?)</span>").Select(Function(m) m.Groups(1).Value))
                Assert.Contains(">" & e(2).ToString() & "</div><span class='small reveal-block'>Cupos", card)
                ' Invariant culture turns a fare of 85 into "85.00" with a point, whatever the
                ' machine's culture.
                Assert.Contains("list-item-price'>" & CDec(e(3)).ToString("0.00", Globalization.CultureInfo.InvariantCulture) & "</h5>", card)
                Assert.Contains("<img src='../img/la/laser.png'", card)
            Next
        Finally
            Db.Rows("delete from dbo.fv_bloqcupos_cuposxlocalizador where str_localizador = $1", locator)
        End Try
        ' A fresh session that never logs in, so the card image must be served to anonymous
        ' visitors too.
        Dim image As New WebSession()
        image.Get("/img/la/laser.png")
        Assert.Equal(HttpStatusCode.OK, image.Status)
    End Sub

    <Fact>
    Public Sub ConsultaCuposShowsABoxPerReservationTenAtMost()
        Dim locator = "C8" & (DateTime.UtcNow.Ticks \ 10000 Mod 100000000000L).ToString()
        Try
            ' Tops the reservation table up to at least 11 rows, so the page has more reservations
            ' than it shows. If there are already 11 or more, nothing is added.
            While CLng(Db.Scalar("select count(*) from dbo.fv_bloqcupos_reservas")) < 11
                NewReservation(locator)
            End While
            Dim web As New WebSession()
            web.LogIn("20000001", "clave2")
            web.Get("/BloqueoCupos/consulta_cupos.aspx")
            Dim boxes = Regex.Matches(web.Html, "<span class='info-box-number'>(\d+)</span>").Select(Function(m) CInt(m.Groups(1).Value)).ToList()
            Assert.Equal(10, boxes.Count)
            ' Ten boxes with ten distinct numbers: no reservation appears twice.
            Assert.Equal(10, boxes.Distinct().Count())
            Dim ids = Db.Rows("select id_reserva from dbo.fv_bloqcupos_reservas").Select(Function(r) CInt(r(0))).ToList()
            ' Every number shown must be an existing id_reserva.
            Assert.All(boxes, Sub(b) Assert.Contains(b, ids))
        Finally
            DeleteReservations(locator)
        End Try
    End Sub

    <Theory>
    <InlineData("/mailTest.aspx", "form1")>
    <InlineData("/test_grid.aspx", "txtName txtCountry btnAdd")>
    <InlineData("/BloqueoCupos/test.aspx", "txt_fechaID lst_rutaID ctr_headerID_sp_userAID ctr_sidebarID_lbl_mnuUserID")>
    <InlineData("/BloqueoCupos/test_form.aspx", "txt_fechaID lst_rutaID ctr_headerID_sp_userAID ctr_sidebarID_lbl_mnuUserID")>
    Public Sub ScratchPagesRenderTheirControls(path As String, ids As String)
        Dim web As New WebSession()
        web.LogIn("20000001", "clave2")
        web.Get(path)
        Assert.Equal(HttpStatusCode.OK, web.Status)
        ' The view-state field shows that the page went through the Web Forms pipeline rather than
        ' failing early.
        Assert.Contains("__VIEWSTATE", web.Html)
        For Each id In ids.Split(" "c)
            ' The closing quote makes each id match whole, not as a prefix of a longer id. Ids go
            ' into the pattern as they stand; the ones given hold only letters, digits and
            ' underscores.
            Assert.Matches("\bid=""" & id & """", web.Html)
        Next
    End Sub

    <Theory>
    <InlineData("/BloqueoCupos/bloq_reportes.aspx")>
    <InlineData("/reportes/reportes.aspx")>
    <InlineData("/BloqueoCupos/bloqueos.aspx")>
    <InlineData("/BloqueoCupos/consulta_cupos.aspx")>
    Public Sub ReportsAndBoardsSendAnAnonymousVisitorToLogin(path As String)
        Dim web As New WebSession()
        ' No LogIn, so the session is anonymous. The URL it ends on must be the login page.
        web.Get(path)
        Assert.Equal("/login.aspx", web.Url.AbsolutePath)
    End Sub

End Class
