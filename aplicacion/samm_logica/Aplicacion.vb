Imports capadatos.samm_datos

Namespace samm_logica

    ''' <summary>
    ''' Parámetros y validaciones de la aplicación.
    ''' </summary>
    Partial Public Class Aplicacion

        ''' <summary>
        ''' Carácter que aceptan las cajas de valores numéricos además de los dígitos: el separador
        ''' decimal de la cultura actual.
        ''' </summary>
        Public Shared Function f_str_validarCaracteres() As String
            Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Function

    End Class

    ''' <summary>
    ''' Claves de las preferencias del usuario.
    ''' </summary>
    Public Enum enu_preferencias
        cnt_subtipoDocumento
        verAutomaticamente2
    End Enum

    ''' <summary>
    ''' Claves de los parámetros generales.
    ''' </summary>
    Public Enum enu_config
        NumeroCifrasDecimales
    End Enum

    ''' <summary>
    ''' Frecuencia de generación de visitas periódicas.
    ''' </summary>
    Public Enum enu_frecuenciaGeneracion
        semanal = 1
        mensual = 2
    End Enum

    ''' <summary>
    ''' Estrategia de las visitas mensuales: 0 un número de día del mes; las demás un día de la semana del mes.
    ''' </summary>
    Public Enum enu_estrategiaVisita
        numeroDia = 0
        primero = 1
        segundo = 2
        tercero = 3
        cuarto = 4
        ultimo = 5
    End Enum

End Namespace
