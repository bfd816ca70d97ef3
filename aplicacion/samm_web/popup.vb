Imports System.Web.UI

Namespace samm_web.Componentes

    ''' <summary>
    ''' Ventana emergente que aloja un componente de ~/controles/ (controles/popup.ascx).
    ''' </summary>
    Public Class popup
        Inherits UserControl

        ''' <summary>
        ''' Se dispara cuando el componente alojado acepta; el emisor es el popup.
        ''' </summary>
        Public Event aceptar As EventHandler

        ''' <summary>Ruta del componente bajo ~/controles/.</summary>
        Public Property a_str_control As String = ""
        ''' <summary>Parámetro que recibe el componente.</summary>
        Public Property a_str_parametro As String = ""
        ''' <summary>Título de la ventana.</summary>
        Public Property a_str_titulo As String = ""
        ''' <summary>Muestra el encabezado de la aplicación.</summary>
        Public Property a_bol_mostrarSAMM As Boolean
        ''' <summary>Se abre desde una pestaña.</summary>
        Public Property a_bol_abreDesdeTab As Boolean
        ''' <summary>Valor de búsqueda "idCliente|valor".</summary>
        Public Property a_str_valorbus As String = ""

        ''' <summary>
        ''' Muestra u oculta la ventana con su componente.
        ''' </summary>
        Public Property a_bol_visible As Boolean
            Get
                Throw New NotImplementedException()
            End Get
            Set(ByVal value As Boolean)
                Throw New NotImplementedException()
            End Set
        End Property

        ''' <summary>
        ''' Dispara aceptar.
        ''' </summary>
        Protected Sub OnAceptar(ByVal e As EventArgs)
            RaiseEvent aceptar(Me, e)
        End Sub

    End Class

End Namespace
