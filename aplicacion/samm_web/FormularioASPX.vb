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

        ''' <summary>
        ''' La cultura es-CO de Mono no da decimales a la moneda (la de .NET le da los de los números): la
        ''' página los restituye, para que un valor en formato de moneda no pierda sus centavos.
        ''' </summary>
        Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
            Dim l_obj_cultura As Globalization.CultureInfo = CType(Threading.Thread.CurrentThread.CurrentCulture.Clone(), Globalization.CultureInfo)
            l_obj_cultura.NumberFormat.CurrencyDecimalDigits = l_obj_cultura.NumberFormat.NumberDecimalDigits
            Threading.Thread.CurrentThread.CurrentCulture = l_obj_cultura
            MyBase.OnPreInit(e)
        End Sub

    End Class

End Namespace
