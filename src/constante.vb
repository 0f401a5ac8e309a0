Public Module constante

    ''' <summary>
    ''' The connection string lives in Web.config (connectionStrings "FuerzaVenta"), not in the code.
    ''' </summary>
    Public ReadOnly Property _str_Conexion As String
        Get
            Return System.Web.Configuration.WebConfigurationManager.ConnectionStrings("FuerzaVenta").ConnectionString
        End Get
    End Property

    Public Const _int_IdPortal As Integer = 5


    Public Const _Mail_Tecnologia As String = "tecnologia@empresa.example"
    Public Const _Mail_TravelCenter As String = "grupoviajes@empresa.example"

    Public Const _Iva_ServFee As Double = 12

    ''' <summary>
    ''' Values are explicit and skip 5 and 6; keep each number fixed and don't rely on member order.
    ''' </summary>
    Enum Status_Pax
        Reservado = 1
        Pagado = 2
        Emitido = 3
        Anulado = 4
        Emitido_Sin_Confirmar_Pago = 7
        Emitido_Pago_Confirmado = 8
        Facturado = 9
    End Enum

    Enum Tipo_Moneda
        Nacional = 1
        Internacional = 2
    End Enum

    ''' <summary>
    ''' Tipo de parametros que se emplean en el aplicativo
    ''' Tabla de parametros
    ''' </summary>
    Enum TipoParm
        intHoraPago = 1
        intDiasRsrva = 2
        strGrpMailPpl = 3
    End Enum

End Module
