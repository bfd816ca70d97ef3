Imports System.Data
Imports capadatos.samm_datos

Namespace samm_catalogos

    ''' <summary>
    ''' Equipos afiliados a un contrato bajo una estrategia de visitas (cnt_contratoDetalleVisita):
    ''' las filas activas de cnt_contratoEquipo que apuntan a la estrategia.
    ''' </summary>
    Public Class afiliacion

        Private ReadOnly m_int_id As Integer

        ''' <summary>
        ''' Afiliación de la estrategia dada.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer)
            m_int_id = p_int_id
        End Sub

        ''' <summary>Tempario de la afiliación (0 si no tiene).</summary>
        Public ReadOnly Property a_int_idTempario As Integer
            Get
                Dim l_dtt_detalle As DataTable = tablas.f_dtt_ejecutarcomando("SELECT [id_catalogo.tempario] FROM cnt_contratoDetalleVisita WHERE id = @p0", m_int_id)
                Return If(l_dtt_detalle.Rows.Count = 0, 0, CInt(l_dtt_detalle.Rows(0)(0)))
            End Get
        End Property

        ''' <summary>
        ''' Número de equipos afiliados.
        ''' </summary>
        Public Function f_int_numequipos() As Integer
            Return f_strV_getEquipos().Length
        End Function

        ''' <summary>
        ''' Ids de los equipos afiliados.
        ''' </summary>
        Public Function f_strV_getEquipos() As String()
            Dim l_dtt_equipos As DataTable = tablas.f_dtt_ejecutarcomando("SELECT DISTINCT id_equipo FROM cnt_contratoEquipo WHERE active = 1 AND id_contratoDetalleVisita = @p0 ORDER BY id_equipo", m_int_id)
            Return (From l_dri_fila As DataRow In l_dtt_equipos.Rows Select CStr(l_dri_fila("id_equipo"))).ToArray()
        End Function

        ''' <summary>
        ''' Quita el equipo de la afiliación: sigue en el contrato, sin estrategia de visitas.
        ''' </summary>
        Public Sub s_quitarEquipo(ByVal p_int_idEquipo As Integer)
            tablas.f_lng_ejecutar("UPDATE cnt_contratoEquipo SET id_contratoDetalleVisita = 0 WHERE active = 1 AND id_contratoDetalleVisita = @p0 AND id_equipo = @p1", m_int_id, p_int_idEquipo)
        End Sub

        ''' <summary>
        ''' Termina la afiliación: su fecha_ff queda en el día en que se generaron las visitas.
        ''' </summary>
        Public Sub s_terminar()
            tablas.f_lng_ejecutar("UPDATE cnt_contratoDetalleVisita SET fecha_ff = @p1 WHERE id = @p0", m_int_id, Date.Today)
        End Sub

    End Class

End Namespace
