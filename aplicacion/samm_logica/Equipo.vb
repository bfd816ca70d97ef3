Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    ''' <summary>
    ''' Reglas de los equipos: horómetro, lecturas y temparios.
    ''' </summary>
    Partial Public Class Equipo

        ''' <summary>
        ''' Fecha de la última lectura del equipo.
        ''' </summary>
        Public Shared Function f_dat_fechaUltimaLectura(ByVal p_int_idEquipo As Integer, ByVal p_str_eid As String) As Date
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
