Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace samm_controles

    ''' <summary>
    ''' Base de los componentes (controles de usuario) de la aplicación: el registro al que se enlazan,
    ''' el parámetro que reciben del popup que los aloja y el evento aceptar.
    ''' </summary>
    Public Class Componente
        Inherits UserControl

        ''' <summary>
        ''' Se dispara cuando el componente termina su trabajo (los argumentos son CommandEventArgs).
        ''' </summary>
        Public Event aceptar As EventHandler

        ''' <summary>
        ''' Id del registro enlazado (se guarda en ViewState).
        ''' </summary>
        Public Property a_int_idRegistro As Integer
            Get
                Return If(ViewState("a_int_idRegistro"), 0)
            End Get
            Set(ByVal value As Integer)
                ViewState("a_int_idRegistro") = value
            End Set
        End Property

        ''' <summary>
        ''' Popup que aloja el componente (Nothing si no está en uno).
        ''' </summary>
        Public Property a_obj_pop As samm_web.Componentes.popup

        ''' <summary>
        ''' Enlaza el componente al registro dado.
        ''' </summary>
        Public Overridable Sub s_enlazar(ByVal p_id As Integer)
            a_int_idRegistro = p_id
        End Sub

        ''' <summary>
        ''' Recibe el parámetro del popup que lo abre.
        ''' </summary>
        Public Overridable Sub s_establecerParametro(ByVal p_str As String)
        End Sub

        ''' <summary>
        ''' Dispara aceptar con el emisor dado.
        ''' </summary>
        Protected Sub OnAceptar(ByVal sender As Object, ByVal e As CommandEventArgs)
            RaiseEvent aceptar(sender, e)
        End Sub

        ''' <summary>
        ''' Dispara aceptar con el componente como emisor.
        ''' </summary>
        Protected Sub OnAceptar(ByVal e As CommandEventArgs)
            OnAceptar(Me, e)
        End Sub

    End Class

End Namespace
