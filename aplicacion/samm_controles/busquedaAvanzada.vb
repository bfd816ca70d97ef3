Imports System.Data
Imports System.Web.UI.WebControls
Imports capadatos.samm_datos

Namespace samm_controles

    ''' <summary>
    ''' Búsqueda de un registro de una tabla (a_str_tabla) mostrando su campo a_str_campo: una lista
    ''' con los registros activos de la empresa que cumplen los filtros.
    ''' </summary>
    Public Class busquedaAvanzada
        Inherits Componente

        ''' <summary>Marca que puede cerrar un filtro y que no es SQL.</summary>
        Private Const c_str_marca As String = "**/**"

        ''' <summary>
        ''' Se dispara cuando el usuario elige un registro.
        ''' </summary>
        Public Event seleccionar(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>Lista de registros (del marcado).</summary>
        Protected WithEvents ddl_valor As DropDownList
        ''' <summary>Validador del valor obligatorio (del marcado).</summary>
        Protected rfv_valor As RequiredFieldValidator

#Region "Propiedades"
        ''' <summary>Tabla donde se busca.</summary>
        Public Property a_str_tabla As String
            Get
                Return If(ViewState("a_str_tabla"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_tabla") = value
            End Set
        End Property

        ''' <summary>Campo que se muestra (por defecto el nombre de la tabla sin su prefijo).</summary>
        Public Property a_str_campo As String
            Get
                Return If(ViewState("a_str_campo"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_campo") = value
            End Set
        End Property

        ''' <summary>Filtro SQL fijo (puede terminar en una marca como **/**contrato**/**, que no es SQL).</summary>
        Public Property a_str_filtros As String
            Get
                Return If(ViewState("a_str_filtros"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_filtros") = value
            End Set
        End Property

        ''' <summary>Filtro SQL temporal (con la misma marca posible).</summary>
        Public Property a_str_filtroTemporal As String
            Get
                Return If(ViewState("a_str_filtroTemporal"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_filtroTemporal") = value
            End Set
        End Property

        ''' <summary>Texto del valor elegido (se muestra aunque los filtros no traigan su registro).</summary>
        Public Property a_str_texto As String
            Get
                Return If(ViewState("a_str_texto"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_texto") = value
            End Set
        End Property

        ''' <summary>Id de un campo oculto del cliente que recibe el valor elegido.</summary>
        Public Property a_str_hidenSeleccionado As String
            Get
                Return If(ViewState("a_str_hidenSeleccionado"), "")
            End Get
            Set(ByVal value As String)
                ViewState("a_str_hidenSeleccionado") = value
            End Set
        End Property

        ''' <summary>Deshabilita la búsqueda.</summary>
        Public Property a_bol_deshabilitar As Boolean
            Get
                Return If(ViewState("a_bol_deshabilitar"), False)
            End Get
            Set(ByVal value As Boolean)
                ViewState("a_bol_deshabilitar") = value
            End Set
        End Property

        ''' <summary>Exige un valor.</summary>
        Public Property a_bln_obligatorio As Boolean
            Get
                Return If(ViewState("a_bln_obligatorio"), False)
            End Get
            Set(ByVal value As Boolean)
                ViewState("a_bln_obligatorio") = value
            End Set
        End Property

        ''' <summary>Id elegido (-1 si no hay); puede fijarse antes de s_enlazar.</summary>
        Public Property ValorSeleccionado As Integer
            Get
                If ddl_valor IsNot Nothing AndAlso ddl_valor.Items.Count > 0 Then Return CInt(ddl_valor.SelectedValue)
                Return If(ViewState("ValorSeleccionado"), -1)
            End Get
            Set(ByVal value As Integer)
                ViewState("ValorSeleccionado") = value
                If ddl_valor IsNot Nothing AndAlso ddl_valor.Items.Count > 0 Then s_seleccionar(value)
            End Set
        End Property
#End Region

#Region "Métodos"
        ''' <summary>
        ''' Carga las opciones de la búsqueda y marca el valor elegido.
        ''' </summary>
        Public Overloads Sub s_enlazar()
            Dim l_str_eid As String = samm_web.web.f_str_empresaActual(a_str_tabla)
            Dim l_str_sql As String = "SELECT id, " & f_str_campo() & " AS texto FROM " & f_str_vista() & " WHERE active = 1"
            If l_str_eid <> "" Then l_str_sql &= " AND eid = @p0"
            For Each l_str_filtro As String In {a_str_filtros, a_str_filtroTemporal}
                l_str_filtro = f_str_sinMarca(l_str_filtro)
                If l_str_filtro <> "" Then l_str_sql &= " AND (" & l_str_filtro & ")"
            Next
            Dim l_int_valor As Integer = ValorSeleccionado
            ddl_valor.Items.Clear()
            ddl_valor.Items.Add(New ListItem("", "-1"))
            For Each l_dtr_fila As DataRow In tablas.f_dtt_ejecutarcomando(l_str_sql & " ORDER BY texto", l_str_eid).Rows
                ddl_valor.Items.Add(New ListItem(CStr(l_dtr_fila("texto")), CStr(l_dtr_fila("id"))))
            Next
            s_seleccionar(l_int_valor)
        End Sub

        ''' <summary>
        ''' El filtro sin la marca que lo cierra (lo que sigue a **/** no es SQL).
        ''' </summary>
        Private Shared Function f_str_sinMarca(ByVal p_str_filtro As String) As String
            Dim l_int_marca As Integer = (p_str_filtro & "").IndexOf(c_str_marca)
            If l_int_marca >= 0 Then p_str_filtro = p_str_filtro.Substring(0, l_int_marca)
            Return (p_str_filtro & "").Trim()
        End Function

        ''' <summary>
        ''' Vista de la tabla: view_ y el nombre con sus puntos cambiados por _.
        ''' </summary>
        Private Function f_str_vista() As String
            Return "view_" & a_str_tabla.Replace(".", "_")
        End Function

        ''' <summary>
        ''' Campo mostrado entre corchetes; sin a_str_campo, la tabla sin su prefijo (equ_equipo → equipo).
        ''' </summary>
        Private Function f_str_campo() As String
            Dim l_str_campo As String = a_str_campo
            If l_str_campo = "" Then l_str_campo = a_str_tabla.Substring(a_str_tabla.IndexOf("_") + 1)
            Return If(l_str_campo.StartsWith("["), l_str_campo, "[" & l_str_campo & "]")
        End Function

        ''' <summary>
        ''' Marca el valor en la lista; uno que los filtros no trajeron se agrega con su texto.
        ''' </summary>
        Private Sub s_seleccionar(ByVal p_int_valor As Integer)
            ddl_valor.ClearSelection()
            Dim l_lit_item As ListItem = ddl_valor.Items.FindByValue(CStr(p_int_valor))
            If l_lit_item Is Nothing AndAlso p_int_valor > 0 Then
                Dim l_str_texto As String = a_str_texto
                If l_str_texto = "" Then
                    Dim l_dtt_fila As DataTable = tablas.f_dtt_ejecutarcomando("SELECT " & f_str_campo() & " FROM " & f_str_vista() & " WHERE id = @p0", p_int_valor)
                    If l_dtt_fila.Rows.Count > 0 Then l_str_texto = CStr(l_dtt_fila.Rows(0)(0))
                End If
                If l_str_texto <> "" Then
                    l_lit_item = New ListItem(l_str_texto, CStr(p_int_valor))
                    ddl_valor.Items.Add(l_lit_item)
                End If
            End If
            If l_lit_item Is Nothing Then l_lit_item = ddl_valor.Items(0)
            l_lit_item.Selected = True
        End Sub

        ''' <summary>
        ''' Dispara seleccionar.
        ''' </summary>
        Protected Sub OnSeleccionar()
            RaiseEvent seleccionar(Me, EventArgs.Empty)
        End Sub
#End Region

#Region "Eventos"
        ''' <summary>
        ''' El usuario cambió el valor: se guarda, el popup que lo contiene lo recuerda como su valor de
        ''' búsqueda ("idCliente|valor", vacío sin elección) si la búsqueda copia su valor a un campo
        ''' oculto, y se avisa.
        ''' </summary>
        Protected Sub ddl_valor_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddl_valor.SelectedIndexChanged
            ViewState("ValorSeleccionado") = CInt(ddl_valor.SelectedValue)
            Dim l_ctl_contenedor As System.Web.UI.Control = If(a_str_hidenSeleccionado = "", Nothing, Parent)
            While l_ctl_contenedor IsNot Nothing AndAlso TypeOf l_ctl_contenedor IsNot samm_web.Componentes.popup
                l_ctl_contenedor = l_ctl_contenedor.Parent
            End While
            If l_ctl_contenedor IsNot Nothing Then CType(l_ctl_contenedor, samm_web.Componentes.popup).a_str_valorbus = ClientID & "|" & If(ValorSeleccionado = -1, "", CStr(ValorSeleccionado))
            OnSeleccionar()
        End Sub

        ''' <summary>
        ''' Aplica el estado a la lista: habilitada (la deshabilitada lleva disabled, que Mono no pone),
        ''' validador, copia al campo oculto (vacía sin elección) y envío al cambiar.
        ''' </summary>
        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ddl_valor.Enabled = Not a_bol_deshabilitar
            If a_bol_deshabilitar Then ddl_valor.Attributes("disabled") = "disabled" Else ddl_valor.Attributes.Remove("disabled")
            rfv_valor.Enabled = a_bln_obligatorio AndAlso Not a_bol_deshabilitar
            Dim l_str_copia As String = ""
            If a_str_hidenSeleccionado <> "" Then l_str_copia = "var h=document.getElementById('" & a_str_hidenSeleccionado & "');if(h)h.value=(this.value=='-1'?'':this.value);"
            ddl_valor.Attributes("onchange") = l_str_copia & Page.ClientScript.GetPostBackEventReference(ddl_valor, "") & ";"
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Control de usuario de la búsqueda (controles/busquedaAvanzada.ascx).
    ''' </summary>
    Public Class controles_busquedaAvanzada
        Inherits busquedaAvanzada
    End Class

End Namespace
