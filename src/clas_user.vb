''' <summary>
''' Two data holders: a base with loosely typed Id and Nombre, and a derived user that adds login
''' and contact fields plus a constructor copying optional arguments into them.
''' </summary>
Public Class clases

    Public Property Id() As Object

    Public Property Nombre() As Object

End Class

Public Class user
    Inherits clases

    Public Property int_cedula() As Integer
    Public Property str_clave() As String
    Public Property int_rol() As Integer
    Public Property bit_status() As Boolean
    Public Property str_email() As String
    Public Property fec_new() As DateTime

    ''' <summary>
    ''' Id is never set here, so it stays Nothing, and omitted value-type arguments fall back to 0,
    ''' False or DateTime.MinValue.
    ''' </summary>
    Public Sub New(Optional ByVal strnombre As String = Nothing, _
                   Optional ByVal intcedula As Integer = Nothing, _
                   Optional ByVal strclave As String = Nothing, _
                   Optional ByVal introl As Integer = Nothing, _
                   Optional ByVal bitstatus As Boolean = Nothing, _
                   Optional ByVal stremail As String = Nothing, _
                   Optional ByVal fecnew As Date = Nothing)

        Me.Nombre = strnombre
        Me.int_cedula = intcedula
        Me.str_clave = strclave
        Me.int_rol = introl
        Me.bit_status = bitstatus
        Me.str_email = stremail
        Me.fec_new = fecnew


    End Sub

End Class
