' Renders the seat-block listing as raw HTML cards. Page_Load checks the session's bitLogin flag
' and redirects to login when it is not True; on a first request only, it calls llenardiv.
' llenardiv takes the rows from GetData, which runs a fixed SELECT joining blocks per locator with
' airlines and routes. It appends one <li> card per row to a StringBuilder and adds the finished
' markup to PlaceHolder1 as a single Literal.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Web.UI

Public Class bloqueos : Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("bitLogin") = True Then
            If Not Page.IsPostBack Then
                llenardiv()
            End If

        Else
            Response.Redirect("../login.aspx")
        End If
    End Sub

    Private Function GetData() As DataTable


        Dim query As String = Nothing
        ' Only rows with a fixed reservation date and an active route are returned. The column
        ' order matters because llenardiv reads fields by position: 1 locator, 3 flight, 4 route,
        ' 5 and 6 departure and arrival times, 7 remaining seats, 10 reservation date, 11 fare, 12
        ' currency label. The CASE gives Bs.F for 1, USD for 2 and NULL for anything else.
        query = "SELECT CL.id,CL.str_localizador,LA.str_descripcion, CL.str_vuelo,CR.str_ruta,CR.str_hora_salida, CR.str_hora_llegada,CL.int_cuposRest,LA.id_la, CR.id_ruta,CL.dt_fecReserva,CR.dc_tarifa,CASE CL.int_moneda WHEN '1' THEN 'Bs.F' WHEN '2' THEN 'USD' END AS int_moneda FROM dbo.Fv_BloqCupos_CuposxLocalizador AS CL INNER JOIN dbo.Fv_BlqCupos_Aerolineas AS LA ON CL.int_la = LA.id_la INNER JOIN dbo.Fv_BlqCupos_Rutas AS CR ON CL.id_ruta = CR.id_ruta WHERE CL.dt_fecReserva = '2018-05-30' AND CR.bit_activo = 1"
        ' The Using blocks dispose the connection, command and adapter when the method returns.
        ' Fill opens the closed connection itself and closes it again afterwards.
        Using connection As New SqlConnection(_str_Conexion)
            Using command As New SqlCommand(query)
                Using adapter As New SqlDataAdapter()
                    command.Connection = connection
                    adapter.SelectCommand = command

                    Using dataTable As New DataTable()
                        adapter.Fill(dataTable)
                        Return dataTable
                    End Using

                End Using
            End Using
        End Using

    End Function

    Sub llenardiv()

        Dim dt As DataTable = Nothing
        Dim horaSalida As String = Nothing
        Dim horaLlegada As String = Nothing

        Dim vuelo As String = Nothing
        Dim localizador As String = Nothing
        Dim ruta() As String = Nothing

        Dim cupos As String = Nothing
        Dim tarifa As String = Nothing
        Dim moneda As String = Nothing
        Dim fechaReserva As String = Nothing

        Try
            dt = GetData()

            ' With zero rows nothing is added, so the placeholder stays empty. An exception from
            ' GetData ends in the empty Catch with the same visible result.
            If dt.Rows.Count > 0 Then

                Dim sb As New StringBuilder()
                Dim i As Integer = 0

                ' Each pass reads the current row through dt.Rows(i) rather than through the loop
                ' variable. That only stays in step because i is incremented at the end of every
                ' pass.
                For Each row As DataRow In dt.Rows


                    horaSalida = dt.Rows(i)(5).ToString
                    horaLlegada = dt.Rows(i)(6).ToString


                    vuelo = dt.Rows(i)(3).ToString
                    localizador = dt.Rows(i)(1).ToString
                    cupos = dt.Rows(i)(7).ToString
                    tarifa = dt.Rows(i)(11).ToString
                    moneda = dt.Rows(i)(12).ToString
                    fechaReserva = dt.Rows(i)(10).ToString

                    ' The route must hold origin and destination separated by a space, e.g. "CCS
                    ' MIA" gives "CCS" and "MIA". With no space, ruta(1) throws and the Catch
                    ' leaves the page without cards.
                    ruta = Split(dt.Rows(i)(4).ToString, " ")
                    ' Each card shows the departure time over the route origin, the arrival time
                    ' over the destination, the flight number, locator and remaining seats, and a
                    ' footer with the currency label, fare and reservation date. The logo image
                    ' and the duration text are the same on every card.
                    sb.Append("<li class='list-item'><div class='list-item-inner'><div class='list-item-footer' style='margin-left: 0;'>" &
                              "<div class='list-item-logo'><img src='../img/la/laser.png' alt='' style='height:130px;width:100%'/></div></div>" &
                              "<div class='list-item-main'><div class='list-item-top'><div class='list-item-content'><div class='list-item-content-left'>" &
                              "<div class='text-bold text-base'>" & horaSalida & "</div><span class='small reveal-block'>" & ruta(0) & "</span></div>" &
                              "<div class='list-item-content-line-wrapper small'><div class='list-item-content-line-top'>6h 50m</div>" &
                              "<div class='list-item-content-line'></div><div class='list-item-content-line-bottom text-primary'>Direct</div></div>" &
                              "<div class='list-item-content-right'><div class='text-bold text-base'>" & horaLlegada & "</div><span class='small reveal-block'>" & ruta(1) & "</span></div>" &
                              "</div></div><hr class='divider divider-wide' style='margin-left: 20%;'><div class='list-item-bottom'><div class='list-item-content'>" &
                              "<div class='list-item-content-left'><div class='text-bold text-base'>" & vuelo & "</div><span class='small reveal-block'>N° Vuelo</span></div>" &
                              "<div class='list-item-content-line-wrapper small'><div class='list-item-content-line-top'>" & localizador & "</div>" &
                              "<div class='list-item-content-line-bottom'><span class='text-primary-dr'>Localizador</span></div></div>" &
                              "<div class='list-item-content-right'><div class='text-bold text-base'>" & cupos & "</div><span class='small reveal-block'>Cupos</span></div>" &
                              "</div></div></div><div class='list-item-footer'><span class='small'>" & moneda & "</span>" &
                              "<h5 class='text-bold list-item-price'>" & tarifa & "</h5><a class='btn btn-info btn-xs btn-no-shadow' href='#'>select</a></div></div>" &
                              "<div class='small text-gray-light list-item-subtitle'>Fecha Reserva: " & fechaReserva & "</div></li>")



                    ' Keeps i pointing at the same row that For Each is visiting. Removing this
                    ' line would render the first row for every card.
                    i = i + 1
                Next


                ' A single Literal carries all the cards, so the placeholder gets exactly one
                ' control whatever the row count.
                Dim literal As Literal = New Literal
                literal.Text = sb.ToString()
                ' create literal with html tags inserted
                PlaceHolder1.Controls.Add(literal)

            End If

        Catch ex As Exception

        End Try

    End Sub


End Class
