Imports System.Globalization
Imports System.Threading
Imports capadatos.samm_datos

''' <summary>
''' Prepara las pruebas que usan la capa de datos en el proceso: la base de demostración y la cultura es-CO.
''' </summary>
Public Module Datos

    ''' <summary>
    ''' Conecta la capa de datos a la base de las pruebas y fija la cultura del hilo.
    ''' </summary>
    Public Sub s_preparar()
        tablas.a_str_conexion = "Server=127.0.0.1;Port=3306;Database=samm;User ID=samm;Password=samm;SslMode=None;CharacterSet=utf8mb4"
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-CO")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("es-CO")
    End Sub

    ''' <summary>
    ''' Primer valor de una consulta.
    ''' </summary>
    Public Function f_obj_valor(ByVal p_str_sql As String, ByVal ParamArray p_obj_valores As Object()) As Object
        Return tablas.f_dtt_ejecutarcomando(p_str_sql, p_obj_valores).Rows(0)(0)
    End Function

End Module
