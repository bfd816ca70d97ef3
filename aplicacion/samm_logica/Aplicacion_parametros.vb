Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Aplicacion

        ''' <summary>
        ''' Valor de un parámetro general de la empresa.
        ''' </summary>
        Public Shared Function f_str_parametroGeneral(ByVal p_str_parametro As String, ByVal p_str_modulo As String, ByVal p_str_eid As String) As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
