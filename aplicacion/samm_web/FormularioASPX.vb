Imports System.Web.UI

Namespace samm_web

    ''' <summary>
    ''' Base de las páginas de la aplicación: dan acceso a su popup.
    ''' </summary>
    Public Class FormularioASPX
        Inherits Page

        ''' <summary>
        ''' Popup de la página (Nothing si no tiene).
        ''' </summary>
        Public Overridable ReadOnly Property popup As Componentes.popup
            Get
                Return TryCast(FindControl("pop_popup"), Componentes.popup)
            End Get
        End Property

    End Class

End Namespace
