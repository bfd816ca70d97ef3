Imports System.Data

Namespace samm_controles

    ''' <summary>
    ''' Grilla de una tabla cuya primera columna es id (controles/grilla.ascx).
    ''' </summary>
    Public Class controles_grilla
        Inherits Componente

        ''' <summary>
        ''' Índice de la fila elegida (-1 si no hay).
        ''' </summary>
        Public Property a_int_indiceSeleccionado As Integer = -1

        ''' <summary>
        ''' Id de la fila elegida (-1 si no hay).
        ''' </summary>
        Public ReadOnly Property a_int_valorSeleccionado As Integer
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        ''' <summary>
        ''' Muestra las filas dadas.
        ''' </summary>
        Public Overloads Sub s_enlazar(ByVal p_dtt_datos As DataTable, ByVal p_bol_seleccionar As Boolean)
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
