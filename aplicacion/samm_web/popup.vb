Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace samm_web.Componentes

    ''' <summary>
    ''' Ventana emergente que aloja un componente de ~/controles/ (controles/popup.ascx).
    ''' </summary>
    Public Class popup
        Inherits UserControl

        ''' <summary>ID fijo del componente alojado: el mismo en cada postback.</summary>
        Private Const c_str_idComponente As String = "ctl_componente"

        ''' <summary>
        ''' Se dispara cuando el componente alojado acepta; el emisor es el popup.
        ''' </summary>
        Public Event aceptar As EventHandler

        ''' <summary>Caja de la ventana (del marcado).</summary>
        Protected pnl_popup As Panel
        ''' <summary>Título de la ventana (del marcado).</summary>
        Protected lbl_titulo As Label
        ''' <summary>Lugar del componente alojado (del marcado).</summary>
        Protected plh_componente As PlaceHolder
        ''' <summary>Botón que cierra la ventana (del marcado).</summary>
        Protected WithEvents lnk_cerrar As LinkButton

        ''' <summary>Ruta del componente bajo ~/controles/.</summary>
        Public Property a_str_control As String
            Get
                Return If(ViewState("a_str_control"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_control") = value
            End Set
        End Property

        ''' <summary>Parámetro que recibe el componente.</summary>
        Public Property a_str_parametro As String
            Get
                Return If(ViewState("a_str_parametro"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_parametro") = value
            End Set
        End Property

        ''' <summary>Título de la ventana.</summary>
        Public Property a_str_titulo As String
            Get
                Return If(ViewState("a_str_titulo"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_titulo") = value
            End Set
        End Property

        ''' <summary>Muestra el encabezado de la aplicación.</summary>
        Public Property a_bol_mostrarSAMM As Boolean
            Get
                Return If(ViewState("a_bol_mostrarSAMM"), False)
            End Get
            Set(ByVal value As Boolean)
                ViewState("a_bol_mostrarSAMM") = value
            End Set
        End Property

        ''' <summary>Se abre desde una pestaña.</summary>
        Public Property a_bol_abreDesdeTab As Boolean
            Get
                Return If(ViewState("a_bol_abreDesdeTab"), False)
            End Get
            Set(ByVal value As Boolean)
                ViewState("a_bol_abreDesdeTab") = value
            End Set
        End Property

        ''' <summary>Valor de búsqueda "idCliente|valor".</summary>
        Public Property a_str_valorbus As String
            Get
                Return If(ViewState("a_str_valorbus"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_valorbus") = value
            End Set
        End Property

        ''' <summary>
        ''' Muestra la ventana cargando de nuevo su componente (que recibe a_str_parametro), u oculta
        ''' la ventana (el componente se quita al final, en OnPreRender, por si aún está trabajando).
        ''' </summary>
        Public Property a_bol_visible As Boolean
            Get
                Return If(ViewState("a_bol_visible"), False)
            End Get
            Set(ByVal value As Boolean)
                ViewState("a_bol_visible") = value
                If value Then
                    plh_componente.Controls.Clear()
                    s_cargarComponente(True)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Carga el componente en su lugar; uno nuevo recibe el parámetro.
        ''' </summary>
        Private Sub s_cargarComponente(ByVal p_bol_nuevo As Boolean)
            Dim l_ctl_componente As Control = LoadControl("~/controles/" & a_str_control)
            l_ctl_componente.ID = c_str_idComponente
            Dim l_obj_componente As samm_controles.Componente = TryCast(l_ctl_componente, samm_controles.Componente)
            ' El popup se asigna antes de agregarlo: su Load puede correr al agregarlo y leerlo.
            If l_obj_componente IsNot Nothing Then
                l_obj_componente.a_obj_pop = Me
                AddHandler l_obj_componente.aceptar, AddressOf s_aceptarComponente
            End If
            plh_componente.Controls.Add(l_ctl_componente)
            If p_bol_nuevo AndAlso l_obj_componente IsNot Nothing Then l_obj_componente.s_establecerParametro(a_str_parametro)
        End Sub

        ''' <summary>
        ''' En cada postback con la ventana visible, crea de nuevo el componente (mismo ID) antes de
        ''' que se cargue su estado, para que lleguen sus datos y eventos.
        ''' </summary>
        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            MyBase.LoadViewState(savedState)
            If a_bol_visible AndAlso plh_componente.Controls.Count = 0 Then s_cargarComponente(False)
        End Sub

        ''' <summary>
        ''' El componente aceptó: se cierra la ventana y se avisa con sus argumentos.
        ''' </summary>
        Private Sub s_aceptarComponente(ByVal sender As Object, ByVal e As EventArgs)
            a_bol_visible = False
            OnAceptar(e)
        End Sub

        ''' <summary>
        ''' Cierra la ventana sin aceptar.
        ''' </summary>
        Protected Sub lnk_cerrar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnk_cerrar.Click
            a_bol_visible = False
        End Sub

        ''' <summary>
        ''' La caja y el componente quedan solo con la ventana visible.
        ''' </summary>
        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            If Not a_bol_visible Then plh_componente.Controls.Clear()
            pnl_popup.Visible = a_bol_visible
            lbl_titulo.Text = a_str_titulo
        End Sub

        ''' <summary>
        ''' Dispara aceptar.
        ''' </summary>
        Protected Sub OnAceptar(ByVal e As EventArgs)
            RaiseEvent aceptar(Me, e)
        End Sub

    End Class

End Namespace
