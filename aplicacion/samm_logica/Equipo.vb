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
            ' La trazabilidad guarda cada lectura; ultimaLectura_fh es la que se guardó con el equipo.
            ' Rige la más reciente de las dos (1900-01-01 si el equipo no tiene lecturas).
            Dim l_dtt_fecha As DataTable = tablas.f_dtt_ejecutarcomando(
                "SELECT MAX(fecha_ff) FROM (SELECT fecha_ff FROM equ_trazabilidad WHERE id_equipo = @p0 AND active = 1 AND horometro > 0 AND (@p1 = '' OR eid = @p1)" &
                " UNION ALL SELECT ultimaLectura_fh FROM equ_equipo WHERE id = @p0) l", p_int_idEquipo, If(p_str_eid, ""))
            If l_dtt_fecha.Rows.Count = 0 OrElse IsDBNull(l_dtt_fecha.Rows(0)(0)) Then Return #1/1/1900#
            Return CDate(l_dtt_fecha.Rows(0)(0))
        End Function

    End Class

End Namespace
