Namespace samm_catalogos

    ''' <summary>
    ''' Equipos afiliados a un contrato bajo una estrategia de visitas (cnt_contratoDetalleVisita).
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
                Throw New NotImplementedException()
            End Get
        End Property

        ''' <summary>
        ''' Número de equipos afiliados.
        ''' </summary>
        Public Function f_int_numequipos() As Integer
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Ids de los equipos afiliados.
        ''' </summary>
        Public Function f_strV_getEquipos() As String()
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Quita el equipo de la afiliación.
        ''' </summary>
        Public Sub s_quitarEquipo(ByVal p_int_idEquipo As Integer)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Termina la afiliación.
        ''' </summary>
        Public Sub s_terminar()
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
