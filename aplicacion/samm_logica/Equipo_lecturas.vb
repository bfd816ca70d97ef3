Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Equipo

        ''' <summary>
        ''' Indica si el catálogo de equipo dado maneja horómetro.
        ''' </summary>
        Public Shared Function f_bol_manejaHorometro(ByVal p_int_idCatalogoEquipo As Integer) As Boolean
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Promedio de horas por día entre las dos últimas lecturas.
        ''' </summary>
        Public Shared Function f_dbl_promedioUltimaTraza(ByVal p_int_idEquipo As Integer, ByVal p_str_eid As String) As Double
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Promedio de horas por día de la vida del equipo.
        ''' </summary>
        Public Shared Function f_dbl_promedioVida(ByVal p_int_idEquipo As Integer, ByVal p_str_eid As String) As Double
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Valida una lectura del horómetro en una fecha; "" o una clave de res_mensajes.
        ''' </summary>
        Public Shared Function f_str_horometroValido(ByVal p_dbl_horometro As Double, ByVal p_int_idEquipo As Integer, ByVal p_dat_fecha As Date) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Registra el movimiento y la lectura del equipo; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_regMovimiento(ByVal p_obj_movimiento As equ_trazabilidad, ByVal p_obj_equipo As equ_equipo, ByVal p_str_licencia As String, ByVal p_str_eid As String) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Ids de los temparios del equipo separados por comas ("" si no tiene).
        ''' </summary>
        Public Shared Function f_str_tempariosXEquipo(ByVal p_int_idEquipo As Integer, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer, ByVal p_bol_soloProyectables As Boolean) As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
