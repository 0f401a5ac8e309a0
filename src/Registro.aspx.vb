Imports System.Data
Imports System.Data.SqlClient
Public Class registro
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every load, postbacks included, so an error shows only when the click handler sets
    ''' it again in the same request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        dv_errorID.Visible = False
    End Sub
    
    ''' <summary>
    ''' The passwords must match, the code must not already exist (EmpVal) and the person must be
    ''' found in one of two source tables. Only then does EmpReg insert the user and send the
    ''' browser to the login page. Each failure shows one message and stops.
    ''' </summary>
    Private Sub btnRegID_ServerClick(sender As Object, e As EventArgs) Handles btnRegID.ServerClick
        Dim vl_strCedula As String
        Dim vl_strClave As String
        Dim vl_strClave2 As String
        Dim vl_str_nombre_res As String
        Dim vl_str_correo_res As String
        Dim bit_nomina As Boolean
        vl_strCedula = txt_cedulaID.Text
        vl_strClave = inpClaveID.Value
        vl_strClave2 = inpClaveBID.Value
        vl_str_nombre_res = Nothing
        vl_str_correo_res = Nothing
        bit_nomina = False

        ' The comparison is exact, so "Abc" and "abc" differ, and it runs before any database
        ' call.
        If vl_strClave <> vl_strClave2 Then
            dv_errorID.Visible = True
            lbl_errorID.Text = "Las claves deben ser las mismas."
            Exit Sub
        Else

            ' EmpVal also returns True when its query fails, so a database error here is reported
            ' as an already registered user.
            If EmpVal() = True Then
                dv_errorID.Visible = True
                lbl_errorID.Text = "El usuario ya esta registrado en el sistema."
                Exit Sub
            Else
                Dim vl_str_sql As String
                vl_str_sql = Nothing
                ' Checked looks up a customer code in CXCA01; unchecked looks up an employee by
                ' identity number in the payroll view.
                If inpFreeID.Checked Then
                    ' The replace/ltrim/replace chain strips leading zeros but keeps inner ones.
                    ' '000120' becomes '   12 ', then '12 ' after ltrim, then '120', so typing 120
                    ' matches.
                    vl_str_sql = "select CXC01,CXC02 from SIPRODATA.dbo.CXCA01 where replace(ltrim(replace(CXC01,'0',' ')),' ','0') = @codigo "
                Else
                    ' Dots are removed only from the stored value, so '1.234.567' matches a typed
                    ' 1234567, and a typed value with dots matches nothing.
                    vl_str_sql = "select Nombres + ' ' + Apellidos as Nombre,Email from ""nomina.example\NOMINASQL"".NOMDB.dbo.ViewEmpleadosQV where REPLACE(CedulaDeIdentidad,'.','') = @codigo"
                End If

                Dim objAdp As New SqlDataAdapter(vl_str_sql, _str_Conexion)
                ' The same @codigo carries whichever text box matches the query chosen above.
                objAdp.SelectCommand.Parameters.AddWithValue("@codigo", If(inpFreeID.Checked, txt_codSiproID.Text, vl_strCedula))
                Dim dtTbl As New DataTable
                Try
                    objAdp.Fill(dtTbl)

                    ' If several rows match, only the first is used.
                    If dtTbl.Rows.Count > 0 Then
                        If inpFreeID.Checked Then
                            bit_nomina = False
                            ' The customer query returns no e-mail, so the name comes from column
                            ' 1 (CXC02) and the e-mail from the form.
                            vl_str_nombre_res = dtTbl.Rows(0).Item(1).ToString
                            vl_str_correo_res = txt_emailFreeID.Text
                        Else
                            bit_nomina = True
                            vl_str_nombre_res = dtTbl.Rows(0).Item(0).ToString
                            vl_str_correo_res = dtTbl.Rows(0).Item(1).ToString
                        End If

                        If EmpReg(vl_str_nombre_res, vl_strClave, vl_str_correo_res, bit_nomina) = True Then
                            Response.Redirect("login.aspx")
                        Else
                            dv_errorID.Visible = True
                            lbl_errorID.Text = "Hubo un error en el registro. Contacte al administrador del sistema."
                        End If
                    Else
                        dv_errorID.Visible = True
                        lbl_errorID.Text = "El usuario no esta registrado en Velridex."
                    End If
                Catch ex As Exception
                    dv_errorID.Visible = True
                    lbl_errorID.Text = "Hubo un error en el registro. Contacte al administrador del sistema."
                End Try
            End If

        End If


    End Sub
    ''' <summary>
    ''' The identity key is read again from the text box chosen by the checkbox, not passed in. Role
    ''' 4 and active status are fixed in the SQL text.
    ''' </summary>
    Public Function EmpReg(str_nombre As String, str_clave As String, str_correo As String, bit_nomina As Boolean) As Boolean
        Dim vl_str_sql As String
        Dim vl_int_cedula As Integer
        Dim vl_int_nomina As Integer
        EmpReg = False
        vl_str_sql = Nothing
        vl_int_cedula = 0
        vl_int_nomina = 0
        If inpFreeID.Checked Then
            vl_int_nomina = 0
            ' CInt throws on text that is not a whole number. The caller's call sits inside its
            ' Try, so that case ends in the generic registration error.
            vl_int_cedula = CInt(txt_codSiproID.Text)
        Else
            vl_int_nomina = 1
            vl_int_cedula = CInt(txt_cedulaID.Text)
        End If
        ' nomina is stored as 1 for payroll employees and 0 for customers, following the checkbox.
        vl_str_sql = "insert into Maestro_Seguridad.dbo.Maestro_Usuarios(int_cedula,str_nombre,str_clave,int_rol,bit_status,str_correo,fecha_creacion,str_registro,nomina) values(@cedula,@nombre,@clave,'4','True',@correo,@fecha,@registro,@nomina )"
        Dim objAdp As New SqlDataAdapter(vl_str_sql, _str_Conexion)
        objAdp.SelectCommand.Parameters.AddWithValue("@cedula", vl_int_cedula)
        objAdp.SelectCommand.Parameters.AddWithValue("@nombre", If(str_nombre, ""))
        objAdp.SelectCommand.Parameters.AddWithValue("@clave", If(str_clave, ""))
        objAdp.SelectCommand.Parameters.AddWithValue("@correo", If(str_correo, ""))
        ' The date is sent as text in the server's current culture format, with the time at
        ' midnight.
        objAdp.SelectCommand.Parameters.AddWithValue("@fecha", CStr(DateTime.Today))
        ' This is the name of the machine running this code, the web server, not the visitor's.
        objAdp.SelectCommand.Parameters.AddWithValue("@registro", My.Computer.Name)
        objAdp.SelectCommand.Parameters.AddWithValue("@nomina", vl_int_nomina)
        Dim objdt As New DataTable
        Try
            ' Fill runs the INSERT through the adapter's SelectCommand; any exception turns into a
            ' False result.
            objAdp.Fill(objdt)
            EmpReg = True
        Catch ex As Exception
            EmpReg = False
        End Try


        Return EmpReg


    End Function
    ''' <summary>
    ''' Returns True when a row already exists for the typed code and also when the query throws, so
    ''' the caller refuses registration in both cases.
    ''' </summary>
    Public Function EmpVal() As Boolean

        Dim vl_str_sql As String
        Dim vl_int_cedula As Integer
        EmpVal = False
        vl_str_sql = Nothing
        vl_int_cedula = 0
        ' Text that is not a whole number matches no user (0) and gets the lookup's own message.
        If inpFreeID.Checked Then
            Integer.TryParse(txt_codSiproID.Text, vl_int_cedula)
        Else
            Integer.TryParse(txt_cedulaID.Text, vl_int_cedula)
        End If

        vl_str_sql = "select * from Maestro_Seguridad.dbo.Maestro_Usuarios where int_cedula = @cedula"
        Dim objAdp As New SqlDataAdapter(vl_str_sql, _str_Conexion)
        objAdp.SelectCommand.Parameters.AddWithValue("@cedula", vl_int_cedula)
        Dim objdt As New DataTable
        Try
            objAdp.Fill(objdt)
            If objdt.Rows.Count > 0 Then
                EmpVal = True
            Else
                EmpVal = False
            End If
        Catch ex As Exception
            EmpVal = True
        End Try


        Return EmpVal
    End Function


End Class
