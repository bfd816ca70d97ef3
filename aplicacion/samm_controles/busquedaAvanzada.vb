Namespace samm_controles

    ''' <summary>
    ''' Búsqueda de un registro de una tabla (a_str_tabla) mostrando su campo a_str_campo.
    ''' </summary>
    Public Class busquedaAvanzada
        Inherits Componente

        ''' <summary>
        ''' Se dispara cuando el usuario elige un registro.
        ''' </summary>
        Public Event seleccionar(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>Tabla donde se busca.</summary>
        Public Property a_str_tabla As String = ""
        ''' <summary>Campo que se muestra.</summary>
        Public Property a_str_campo As String = ""
        ''' <summary>Filtro SQL fijo (puede terminar en una marca como **/**contrato**/**, que no es SQL).</summary>
        Public Property a_str_filtros As String = ""
        ''' <summary>Filtro SQL temporal.</summary>
        Public Property a_str_filtroTemporal As String = ""
        ''' <summary>Texto del registro elegido.</summary>
        Public Property a_str_texto As String = ""
        ''' <summary>Id de un campo oculto del cliente que recibe el valor elegido.</summary>
        Public Property a_str_hidenSeleccionado As String = ""
        ''' <summary>Deshabilita la búsqueda.</summary>
        Public Property a_bol_deshabilitar As Boolean
        ''' <summary>Exige un valor.</summary>
        Public Property a_bln_obligatorio As Boolean
        ''' <summary>Id elegido (-1 si no hay).</summary>
        Public Property ValorSeleccionado As Integer = -1

        ''' <summary>
        ''' Carga las opciones de la búsqueda.
        ''' </summary>
        Public Sub s_enlazar()
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Dispara seleccionar.
        ''' </summary>
        Protected Sub OnSeleccionar()
            RaiseEvent seleccionar(Me, EventArgs.Empty)
        End Sub

    End Class

    ''' <summary>
    ''' Control de usuario de la búsqueda (controles/busquedaAvanzada.ascx).
    ''' </summary>
    Public Class controles_busquedaAvanzada
        Inherits busquedaAvanzada
    End Class

End Namespace
