Imports System.Data
Imports System.Data.SqlClient
Imports System.Net.Mail


''' <summary>
''' Wraps data access for a seat-blocking and reservation system on SQL Server. Each method opens
''' its own connection from the connection string in _str_Conexion and closes it before returning,
''' and no method relies on state left by another. Lookups report status codes instead of throwing:
''' the validation methods use 1 for a free or favourable result and -1 for a conflict, an unknown
''' option or any exception, while login and the flight filter return Nothing on failure. Login, the
''' flight filter and mail go through stored procedures, and validation and parameter reads use
''' parameterized SELECT text.
''' </summary>
Public Class request
    '' Metodo de Login
    Public Function UserLogin(ByVal int_idcedula As Integer, ByVal str_pass As String) As Collection
        Dim colUsuario As New Collection
        Dim cmd As New SqlCommand("sp_FV_UserLogin")
        Dim band As Boolean = False

        Try
            cmd.Parameters.AddWithValue("int_cedula", int_idcedula)
            cmd.Parameters.AddWithValue("str_clave", str_pass)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Connection = New SqlConnection(_str_Conexion)
            cmd.Connection.Open()

            Dim dr As SqlDataReader
            dr = cmd.ExecuteReader

            While dr.Read
                ' The cedula column is turned into a string and compared with the Integer
                ' argument, so VB converts it back to a number; a stored "123" matches an argument
                ' of 123.
                If int_idcedula = dr.Item("int_cedula").ToString() And str_pass = dr.Item("str_clave").ToString() Then
                    colUsuario.Add(New user(dr.Item("str_nombre"), dr.Item("int_cedula"), dr.Item("str_clave"), dr.Item("int_rol"), dr.Item("bit_status"), dr.Item("str_correo"), dr.Item("fecha_creacion")))
                    band = True
                End If
            End While

            ' band stays False when no row passed the check, including when the procedure returns
            ' no rows.
            If Not band Then
                dr.Close()
                cmd.Connection.Close()
                colUsuario = Nothing
                Return colUsuario
            End If

            dr.Close()
            cmd.Connection.Close()

            Return colUsuario
        Catch ex As Exception
            cmd.Connection.Close()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks whether a reservation number (option 1), a localizador (2) or a cedula within a
    ''' localizador (3) is already taken. Returns 1 when no row is found, meaning the value is free,
    ''' and -1 when a row exists, the query fails or intoption is any other value, including the
    ''' default 0.
    ''' </summary>
    Public Function RegistroValidacion(Optional ByVal int_noReserva As Integer = 0,
                                       Optional ByVal str_noLocalizador As String = Nothing,
                                       Optional ByVal int_dnipax As Integer = 0,
                                       Optional ByVal dt_fecResera As Date = Nothing,
                                       Optional ByVal intoption As Integer = 0) As Integer
        Dim sql As String = Nothing
        Dim da As SqlDataAdapter
        Dim dt As DataTable

        Select Case intoption
            Case 1 ' numero de reserva
                sql = Nothing
                sql = "select * from dbo.Fv_BloqCupos_Reservas where id_reserva = @int_noReserva"
                da = New SqlDataAdapter(sql, _str_Conexion)
                da.SelectCommand.Parameters.AddWithValue("@int_noReserva", int_noReserva)
                dt = New DataTable
                Try
                    da.Fill(dt)
                    If dt.Rows.Count > 0 Then
                        Return -1
                    Else
                        Return 1
                    End If
                Catch ex As Exception
                    Return -1
                End Try
            Case 2  ' numero de localizador
                sql = Nothing
                sql = "select * from dbo.Fv_BloqCupos_Reservas where str_nroLocalizador = @str_noLocalizador"
                da = New SqlDataAdapter(sql, _str_Conexion)
                ' A Nothing localizador is sent as an empty string, so the parameter always
                ' carries a string value.
                da.SelectCommand.Parameters.AddWithValue("@str_noLocalizador", If(str_noLocalizador, ""))
                dt = New DataTable

                Try
                    da.Fill(dt)
                    If dt.Rows.Count > 0 Then
                        Return -1
                    Else
                        Return 1
                    End If
                Catch ex As Exception
                    Return -1
                End Try

            Case 3 ' validacion de numero de cedula
                sql = Nothing
                ' Passengers with id_status 4 are ignored, so a cedula whose only registration has
                ' that status counts as free and returns 1.
                sql = "select id_pax,int_nroReserva,int_cedula from dbo.FV_BlqCupos_RegPaxCupos as CR inner join dbo.Fv_BloqCupos_Reservas as RR on CR.int_nroReserva = RR.id_reserva where CR.int_cedula = @int_dnipax and RR.str_nroLocalizador = @str_noLocalizador and CR.id_status <> 4"
                da = New SqlDataAdapter(sql, _str_Conexion)
                ' The cedula is bound as a string, so 12345 is sent as "12345".
                da.SelectCommand.Parameters.AddWithValue("@int_dnipax", CStr(int_dnipax))
                da.SelectCommand.Parameters.AddWithValue("@str_noLocalizador", If(str_noLocalizador, ""))
                dt = New DataTable

                Try
                    da.Fill(dt)
                    If dt.Rows.Count > 0 Then
                        Return -1
                    Else
                        Return 1
                    End If
                Catch ex As Exception
                    Return -1
                End Try
            Case Else
                Return -1
        End Select
    End Function


    ''' <summary>
    ''' Passes the sender, recipient, copy, body and subject to sp_FV_EnviarCorreo, and this method
    ''' builds no message itself. Returns True only if opening the connection and running the
    ''' procedure raised no exception.
    ''' </summary>
    Function EnviarCorreo(ByVal str_mailTo As String, Optional ByVal str_cuerpoMnsje As String = Nothing, Optional ByVal str_mailFrom As String = Nothing, Optional ByVal str_mailToCopy As String = Nothing, Optional ByVal str_Asunto As String = Nothing) As Boolean
        Dim cmd As New SqlCommand("sp_FV_EnviarCorreo")

        Try

            cmd.CommandType = CommandType.StoredProcedure

            cmd.Connection = New SqlConnection(_str_Conexion)
            cmd.Parameters.AddWithValue("strRemitente", str_mailFrom)
            cmd.Parameters.AddWithValue("strReceptor", str_mailTo)
            cmd.Parameters.AddWithValue("strReceptorCopy", str_mailToCopy)
            cmd.Parameters.AddWithValue("strMensaje", str_cuerpoMnsje)
            cmd.Parameters.AddWithValue("strsubject", str_Asunto)

            cmd.Connection.Open()
            cmd.ExecuteNonQuery()
            cmd.Connection.Close()
        Catch ex As Exception
            cmd.Connection.Close()
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' No return type is declared, so the result is an Object. It is an Integer for the hour or day
    ''' parameter, a String for the mail group, 1 when the parameter table is empty, and -1 for an
    ''' unknown intTipo or an exception, so a real parameter value of 1 or -1 looks the same as
    ''' these codes.
    ''' </summary>
    Public Function Parametros(ByVal intTipo As Integer)
        Dim sql As String = Nothing
        Dim da As SqlDataAdapter
        Dim dt As DataTable
        Dim ParametroHoraPago As Integer = 0
        Dim ParametroDiasRsrva As Integer = 0
        Dim ParametroGrpMailPpl As String = Nothing
        sql = "select * from dbo.Fv_BloqCupos_Parametros"
        da = New SqlDataAdapter(sql, _str_Conexion)
        dt = New DataTable

        Try
            da.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' Only the first row is read, and each parameter is taken by column position 0, 1
                ' or 2, so the column order of Fv_BloqCupos_Parametros must stay as it is.
                Select Case intTipo
                    Case TipoParm.intHoraPago
                        ParametroHoraPago = dt.Rows(0).Item(0)
                        Return ParametroHoraPago
                    Case TipoParm.intDiasRsrva
                        ParametroDiasRsrva = dt.Rows(0).Item(1)
                        Return ParametroDiasRsrva
                    Case TipoParm.strGrpMailPpl
                        ParametroGrpMailPpl = dt.Rows(0).Item(2)
                        Return ParametroGrpMailPpl
                    Case Else
                        Return -1
                End Select
            Else
                Return 1 ' Retorna Verdadero
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Runs sp_FV_BloqFiltRegReserva and copies five named columns of each row into a new DataTable
    ''' whose columns have no declared type and so default to String. Returns Nothing if the
    ''' procedure or any column read throws.
    ''' </summary>
    Public Function ConsFiltBloqueos() As DataTable
        Dim cmd As New SqlCommand("sp_FV_BloqFiltRegReserva")
        Dim dt As New DataTable
        Dim dr As SqlDataReader = Nothing
        Try
            cmd.CommandType = CommandType.StoredProcedure

            cmd.Connection = New SqlConnection(_str_Conexion)

            cmd.Connection.Open()

            ' The procedure runs here and once more through ExecuteReader below, and only the
            ' reader's rows fill the table.
            cmd.ExecuteNonQuery()
            dr = cmd.ExecuteReader()
            dt.Columns.Add("str_descripcion")
            dt.Columns.Add("str_vuelo")
            dt.Columns.Add("str_ruta")
            dt.Columns.Add("str_hora_salida")
            dt.Columns.Add("str_hora_llegada")
            While dr.Read
                dt.Rows.Add(dr.Item("str_descripcion"), dr.Item("str_vuelo"), dr.Item("str_ruta"), dr.Item("str_hora_salida"), dr.Item("str_hora_llegada"))
            End While
            dr.Close()
            cmd.Connection.Close()
        Catch ex As Exception
            cmd.Connection.Close()
            dt = Nothing
            Return dt
        End Try
        Return dt
    End Function


    ''' <summary>
    ''' Compares the active passengers registered under a localizador with its seat allowance,
    ''' returning an Integer boxed as Object. Gives -1 when the count has reached the allowance or
    ''' on error, and 1 when room remains.
    ''' </summary>
    Public Function Alerta_CuposxLocalizador(ByVal strLocalizador As String)
        Dim sql As String = Nothing
        Dim da As SqlDataAdapter
        Dim dt As DataTable
        Dim int_countPax As Integer
        Dim int_Cupos As Integer

        int_countPax = 0
        int_Cupos = 0
        sql = "select count(id_pax) as paxcount,cl.int_cupos from dbo.FV_BlqCupos_RegPaxCupos as cp inner join dbo.Fv_BloqCupos_CuposxLocalizador as cl on cp.str_localizador = cl.str_localizador where cp.str_localizador = @strLocalizador and cp.id_status <> 4 group by int_cupos"
        da = New SqlDataAdapter(sql, _str_Conexion)
        da.SelectCommand.Parameters.AddWithValue("@strLocalizador", If(strLocalizador, ""))
        dt = New DataTable
        Try
            da.Fill(dt)
            If dt.Rows.Count > 0 Then
                int_countPax = dt.Rows(0).Item(0)
                int_Cupos = dt.Rows(0).Item(1)
                ' With 5 active passengers and int_cupos of 5, 5 >= 5 gives -1, while 4 passengers
                ' give 1.
                If int_countPax >= int_Cupos Then
                    Return -1
                Else
                    Return 1
                End If
            Else
                ' The inner join returns no row for a localizador with no active passengers or
                ' with no entry in Fv_BloqCupos_CuposxLocalizador, so both cases report room.
                Return 1
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function

End Class
