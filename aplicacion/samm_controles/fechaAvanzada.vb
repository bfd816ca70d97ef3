Namespace samm_controles

    ''' <summary>
    ''' Caja de fecha en dd/MM/yyyy con su validador obligatorio rfv_fecha.
    ''' </summary>
    Public Class fechaAvanzada
        Inherits Componente

        ''' <summary>
        ''' Fecha elegida (1900-01-01 si está vacía).
        ''' </summary>
        Public Property FechaSeleccionada As Date
            Get
                Throw New NotImplementedException()
            End Get
            Set(ByVal value As Date)
                Throw New NotImplementedException()
            End Set
        End Property

        ''' <summary>
        ''' Texto de la caja.
        ''' </summary>
        Public ReadOnly Property Texto As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Control de usuario de la fecha (controles/general/fechaAvanzada.ascx).
    ''' </summary>
    Public Class controles_general_fechaAvanzada
        Inherits fechaAvanzada
    End Class

End Namespace
