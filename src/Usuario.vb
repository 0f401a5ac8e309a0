''' <summary>
''' Plain data holder for one user record: eleven properties filled in one step by a constructor
''' whose arguments are all optional, with no validation or behaviour beyond copying.
''' </summary>
Public Class Usuario
    Public Property id() As Object
    Public Property str_nombre() As String
    Public Property str_apellido() As String
    Public Property int_cedula() As Integer
    Public Property str_clave() As String
    Public Property int_rol() As Integer
    Public Property bit_status() As Boolean
    Public Property str_email() As String
    Public Property fec_new() As DateTime
    Public Property id_cargo() As Integer
    Public Property bit_nom() As Boolean


    ''' <summary>
    ''' A Nothing default gives each value type its zero value, so an omitted Integer becomes 0, a
    ''' Boolean False and the Date DateTime.MinValue, while an omitted String stays Nothing.
    ''' </summary>
    Public Sub New(Optional ByVal intid As Integer = Nothing, _
                   Optional ByVal strnombre As String = Nothing, _
                   Optional ByVal strapellido As String = Nothing, _
                   Optional ByVal intcedula As Integer = Nothing, _
                   Optional ByVal strclave As String = Nothing, _
                   Optional ByVal introl As Integer = Nothing, _
                   Optional ByVal bitstatus As Boolean = Nothing, _
                   Optional ByVal stremail As String = Nothing, _
                   Optional ByVal fecnew As Date = Nothing, _
                   Optional ByVal intcargo As Integer = Nothing, _
                   Optional ByVal bitnom As Boolean = Nothing)

        ' id is typed Object but is fed the Integer intid, so it always holds a boxed Integer and
        ' is 0 rather than Nothing when the argument is omitted.
        Me.id = intid
        Me.str_nombre = strnombre
        Me.str_apellido = strapellido
        Me.int_cedula = intcedula
        Me.str_clave = strclave
        Me.int_rol = introl
        Me.bit_status = bitstatus
        Me.str_email = stremail
        Me.fec_new = fecnew
        Me.id_cargo = intcargo
        Me.bit_nom = bitnom


    End Sub


End Class
