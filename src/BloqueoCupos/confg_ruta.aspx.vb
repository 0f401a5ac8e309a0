' Manages flight routes behind a session login check. On the first request it fills the airline
' drop-down and the route grid from the database, and the form's submit button inserts a new
' route. Both loaders report a database failure through the shared error panel (dv_errorID,
' lbl_errorID) instead of throwing. Activar_Tabs chooses which tab is shown, the route list or the
' new-route form, and a failed save uses it to keep the form open.
Imports System.Data
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Public Class confg_ruta
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A session whose bitLogin is not True, including one with no value, goes to the login page.
    ''' Lists are bound only on the first request, so a postback does not rebind them and reset the
    ''' user's selection.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("bitLogin") = True Then

            If Not Page.IsPostBack Then
                ListarLineasAereas()
                Consulta_ListRutas()
            End If
        Else
            Response.Redirect("../login.aspx")
        End If

    End Sub

    ''' <summary>
    ''' Fills lst_laID with every airline row, using id_la as the value and str_descripcion as the
    ''' text, then puts a placeholder at index 0. The placeholder's value equals its text, so it
    ''' fails the numeric check in the insert handler. With no rows, the list gets only a "No hay
    ''' datos" item.
    ''' </summary>
    Public Sub ListarLineasAereas()
        Dim sql As String = Nothing

        sql = "select * from dbo.Fv_BlqCupos_Aerolineas"

        Dim da As SqlDataAdapter = New SqlDataAdapter(sql, _str_Conexion)

        Dim dtTable As DataTable = New DataTable

        Try
            da.Fill(dtTable)

            If dtTable.Rows.Count > 0 Then
                lst_laID.DataSource = dtTable
                lst_laID.DataMember = "dbo.Fv_BlqCupos_Aerolineas"
                lst_laID.DataValueField = "id_la"
                lst_laID.DataTextField = "str_descripcion"
                lst_laID.DataBind()
                lst_laID.Items.Insert(0, "Seleccione la aerolinea")
            Else
                dtTable = Nothing

                lst_laID.Items.Insert(0, "No hay datos")
            End If
        Catch ex As Exception
            dv_errorID.Visible = True
            lbl_errorID.Text = "Contacte al administrador del sistema."
        End Try

    End Sub

    ''' <summary>
    ''' Loads every route with its airline name, ordered by id_ruta. The inner join drops any route
    ''' whose int_la matches no airline. The CASE columns turn codes into display text: int_moneda 1
    ''' gives "BS.F", 2 gives "USD" and any other value "-"; bit_activo 1 gives "SI" and 0 gives
    ''' "NO".
    ''' </summary>
    Public Sub Consulta_ListRutas()
        Dim sql As String = Nothing

        sql = "select RT.id_ruta,RT.str_ruta,RT.str_descripcion,RT.str_hora_salida,RT.str_hora_llegada," &
              "RT.dt_reg_fecha,RT.str_vuelo,RT.bit_activo,RT.int_la,RT.int_moneda,LA.str_descripcion AS STR_LA," &
              "CASE WHEN RT.int_moneda = 1 THEN 'BS.F' WHEN RT.int_moneda = 2 THEN 'USD' ELSE '-' END AS strmoneda," &
              "CASE WHEN RT.bit_activo = 1 THEN 'SI' WHEN RT.bit_activo = 0 THEN 'NO' ELSE '-' END AS RT_ACTIVA " &
              "from dbo.Fv_BlqCupos_Rutas AS RT " &
              "INNER JOIN dbo.Fv_BlqCupos_Aerolineas AS LA ON RT.int_la = LA.id_la " &
              "ORDER BY RT.id_ruta"
        Dim da As SqlDataAdapter = New SqlDataAdapter(sql, _str_Conexion)

        Dim dtTable As DataTable = New DataTable

        Try
            da.Fill(dtTable)
            If dtTable.Rows.Count > 0 Then
                grvRutas.DataSource = dtTable
                grvRutas.DataBind()
                ' HeaderRow exists only after at least one row is bound, so the thead section is
                ' set here and not in the empty branch.
                grvRutas.UseAccessibleHeader = True
                grvRutas.HeaderRow.TableSection = TableRowSection.TableHeader
            Else
                ' Binding to Nothing clears any rows shown before.
                grvRutas.DataSourceID = Nothing
                grvRutas.DataSource = Nothing
                grvRutas.DataBind()

            End If
        Catch ex As Exception
            dv_errorID.Visible = True
            lbl_errorID.Text = "Contacte al administrador del sistema."
        End Try

    End Sub

    ''' <summary>
    ''' Option 1 shows the route list pane (activity) and option 2 the new-route pane (settings);
    ''' any other value changes nothing. Both panes and both tab items are set each time, so only
    ''' one reads as active.
    ''' </summary>
    Public Sub Activar_Tabs(ByVal intOpcion As Integer)
        Select Case intOpcion
            Case 1
                activity.Attributes.Add("class", "tab-pane active")
                settings.Attributes.Add("class", "tab-pane")

                li_tabRutasID.Attributes.Add("class", "active")
                li_tabRutasID.Attributes.Add("aria-expanded", "true")

                li_tabNvaRutaID.Attributes.Add("class", "")
                li_tabNvaRutaID.Attributes.Add("aria-expanded", "false")

            Case 2
                settings.Attributes.Add("class", "tab-pane active")
                activity.Attributes.Add("class", "tab-pane")

                li_tabRutasID.Attributes.Add("class", "")
                li_tabRutasID.Attributes.Add("aria-expanded", "false")

                li_tabNvaRutaID.Attributes.Add("class", "active")
                li_tabNvaRutaID.Attributes.Add("aria-expanded", "true")
        End Select
    End Sub

    ''' <summary>
    ''' Empties the five text inputs and rebinds the airline list from the database.
    ''' </summary>
    Public Sub LimpiarCampos()
        inpRtSiglaID.Value = Nothing

        inpRtDescrpID.Value = Nothing

        inpRtHoraSdaID.Value = Nothing

        inpRtHoraLledaID.Value = Nothing

        inpRtVueloID.Value = Nothing

        ListarLineasAereas()

    End Sub

    Private Sub btn_regRutaID_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn_regRutaID.ServerClick
        Dim sql As String = Nothing
        Dim strSigla As String = Nothing
        Dim strDescripcion As String = Nothing
        Dim strHoraSda As String = Nothing
        Dim strHoraLlda As String = Nothing
        Dim strVuelo As String = Nothing
        Dim strRegistro As String = Nothing
        Dim intAerolinea As Integer = 0
        Dim intMoneda As Integer = 0

        dv_errorID.Visible = False

        strSigla = inpRtSiglaID.Value
        strDescripcion = inpRtDescrpID.Value
        strHoraSda = inpRtHoraSdaID.Value
        strHoraLlda = inpRtHoraLledaID.Value
        ' This needs Session("User_CI") to be set. This read and the conversions below run
        ' before the Try.
        strRegistro = Session("User_CI").ToString
        strVuelo = inpRtVueloID.Value
        ' The list's placeholder (or its no-data item) is not an airline.
        If Not Integer.TryParse(lst_laID.SelectedValue, intAerolinea) Then
            dv_errorID.Visible = True
            lbl_errorID.Text = "Debe seleccionar una línea aérea."
            Activar_Tabs(2)
            Exit Sub
        End If
        ' The currency code saved here is what the grid later shows as "BS.F" for 1 or "USD" for
        ' 2.
        intMoneda = CInt(lstMoneda.SelectedValue)

        ' dt_reg_fecha takes the server's getdate(), and bit_activo is always 1, so every new
        ' route starts active.
        sql = "INSERT INTO [dbo].[Fv_BlqCupos_Rutas]" &
              "([str_ruta]" &
              ",[str_descripcion]" &
              ",[str_hora_salida]" &
              ",[str_hora_llegada]" &
              ",[dt_reg_fecha]" &
              ",[str_registro]" &
              ",[str_vuelo]" &
              ",[bit_activo]" &
              ",[int_la]" &
              ",[int_moneda])" &
              "VALUES(@str_ruta,@str_descripcion,@str_hora_salida,@str_hora_llegada,getdate()," &
              "@str_registro,@str_vuelo,1,@int_la,@int_moneda)"

        Dim da As SqlDataAdapter = New SqlDataAdapter(sql, _str_Conexion)
        da.SelectCommand.Parameters.AddWithValue("@str_ruta", strSigla)
        da.SelectCommand.Parameters.AddWithValue("@str_descripcion", strDescripcion)
        da.SelectCommand.Parameters.AddWithValue("@str_hora_salida", strHoraSda)
        da.SelectCommand.Parameters.AddWithValue("@str_hora_llegada", strHoraLlda)
        da.SelectCommand.Parameters.AddWithValue("@str_registro", strRegistro)
        da.SelectCommand.Parameters.AddWithValue("@str_vuelo", strVuelo)
        da.SelectCommand.Parameters.AddWithValue("@int_la", intAerolinea)
        da.SelectCommand.Parameters.AddWithValue("@int_moneda", intMoneda)
        Dim dtTable As DataTable = New DataTable

        Try
            ' Fill runs the INSERT through the adapter's SelectCommand. No rows come back, so only
            ' success or an exception matters.
            da.Fill(dtTable)
            dv_regOkID.Visible = True
            lbl_RegOkID.Text = "El registro fue guardado."
            LimpiarCampos()
        Catch ex As Exception
            dv_regOkID.Visible = False
            dv_errorID.Visible = True
            lbl_errorID.Text = "Contacte al administrador del sistema."
            ' On failure the form tab stays open and Exit Sub skips the redirect, so the typed
            ' values remain for another try.
            Activar_Tabs(2)
            Exit Sub
        End Try
        ' Reached only after a successful insert. The redirect starts a fresh request, so
        ' Page_Load rebinds the grid with the new route.
        Response.Redirect("confg_ruta.aspx")
    End Sub

    Protected Sub grvRutas_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs)

    End Sub
End Class
