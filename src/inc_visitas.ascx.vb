' Lists the fixed visits of one contract in a paged grid, and lets the user filter, create, edit
' and delete them through the page's shared popup. s_enlazar prepares the filter controls and may
' load the grid at once. f_str_filtro turns the controls into a SQL condition, f_dtt_enlazarGrilla
' runs the query and fills the equipment columns, and s_actualizar binds the result. The selected
' visit id is kept in ViewState across postbacks: a row click sets it, and selection and
' RowDataBound decide whether delete is allowed. s_aceptarPopup clears it and reloads once a cnt
' popup is accepted, so Page_Load must attach that handler on every request.
Imports samm_web
Imports samm_web.web
Imports samm_web.Componentes
Imports samm_controles
Imports capadatos.samm_datos
Imports samm_logica
Imports samm_logica.Miscelanea
Imports System.Data
Partial Class controles_cnt_inc_visitas
    Inherits Componente

    ''' <summary>
    ''' The id of the visit selected in the grid, kept in ViewState so edit and delete still know it
    ''' after a postback. While it is unset, the Nothing from ViewState converts to 0, which the
    ''' rest of the code reads as "no visit selected".
    ''' </summary>
    Public Property a_int_idVisita() As Integer
        Get
            Return Me.ViewState("a_int_idVisita")
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("a_int_idVisita") = value
        End Set
    End Property

    ''' <summary>
    ''' Resets the component for the record given to the base class. It clears the equipment choice
    ''' and disables edit and delete until a row is picked.
    ''' </summary>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        MyBase.s_enlazar(p_id)
        bus_equipo.ValorSeleccionado = 0
        chk_desafiliados.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "ver_equipos_desafiliados")
        bti_editar.Enabled = False
        bti_eliminar.Enabled = False
        grd_visitas.AllowPaging = True
        grd_visitas.PagerSettings.Mode = PagerButtons.NumericFirstLast

        ' The mode items are added only when the list is empty, so binding again does not
        ' duplicate them. The selection below is still reset to "all" on every bind.
        If rbl_modo.Items.Count = 0 Then
            rbl_modo.Items.Add(New ListItem(f_str_textoDesdeArchivoRecurso("res_etiquetas", "todas"), " 1=1"))
            rbl_modo.Items.Add(New ListItem(f_str_textoDesdeArchivoRecurso("res_etiquetas", "manual"), "id_contratoDetalleVisita=0"))
            rbl_modo.Items.Add(New ListItem(f_str_textoDesdeArchivoRecurso("res_etiquetas", "automaticas"), "id_contratoDetalleVisita>0"))

        End If
        rbl_modo.SelectedIndex = 0

        lbl_modo.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas", "visitas")

        ' Headers are set by column position, so they depend on the column order of the grid
        ' markup; columns 0 to 2 keep their own headers.
        grd_visitas.Columns(3).HeaderText = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cnt_visitafija_fecha_ff")
        grd_visitas.Columns(4).HeaderText = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cnt_visitafija_horometro")
        grd_visitas.Columns(5).HeaderText = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "equ_equipo_id_equipo")
        grd_visitas.Columns(6).HeaderText = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cnt_visitafija_id_catalogo_tempario")
        grd_visitas.Columns(7).HeaderText = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cnt_fechaCreacion")
        grd_visitas.Columns(8).HeaderText = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cnt_contrato_proveedor")
        grd_visitas.Columns(9).HeaderText = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "doc_documento_documento_numero")
        grd_visitas.Columns(10).HeaderText = f_str_textoDesdeArchivoRecurso("res_campoGrilla", "equ_trazabilidad_fecha_ff")

        ' The equipment search is limited to equipment linked to this contract with active=1.
        ' chk_desafiliados_CheckedChanged swaps this for the same query without the active
        ' condition.
        bus_equipo.a_str_filtros = ("id in (select id_equipo from cnt_contratoEquipo where id_contrato=" & a_int_idRegistro & " and active=1 group by id_equipo) **/**contrato**/**")
        bus_equipo.s_enlazar()
        bus_tempario.s_enlazar()
        bus_zona.s_enlazar()

        ' A date at or before 1/1/1900 counts as unset. The range then defaults to today through
        ' today plus seven days, and a date the user already chose is left as it is.
        If fec_fecha_ff.FechaSeleccionada <= New Date(1900, 1, 1) Then fec_fecha_ff.FechaSeleccionada = Now
        If fec_fecha_ff_bus.FechaSeleccionada <= New Date(1900, 1, 1) Then fec_fecha_ff_bus.FechaSeleccionada = Now.AddDays(7) 'colocar la actual mas 7 dias
        ' The grid loads at once only when the preference equals 1. Any other number clears the
        ' grid, and an empty or non-numeric preference leaves the grid untouched.
        If f_str_leerPreferencia(enu_preferencias.verAutomaticamente2.ToString()) <> "" Then
            If EsNumero(f_str_leerPreferencia(enu_preferencias.verAutomaticamente2.ToString())) Then
                If f_str_leerPreferencia(enu_preferencias.verAutomaticamente2.ToString()) = 1 Then
                    s_actualizar()
                Else
                    grd_visitas.DataSource = Nothing
                    grd_visitas.DataBind()
                End If
            End If
        End If

    End Sub
    Protected Sub bti_aceptar_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles bti_aceptar.Click

        ' The page is reset before reloading, because a narrower filter can return fewer pages
        ' than the current index.
        grd_visitas.PageIndex = 0
        s_actualizar()
    End Sub
    ''' <summary>
    ''' Builds the WHERE condition by string concatenation. Starting with "1=1" lets every clause
    ''' begin with " and ", so the result is never empty. A selector value of 0 means no filter for
    ''' that field. Dates are written as dd/MM/yyyy and read back by SQL Server style 103, which
    ''' expects that order.
    ''' </summary>
    Private Function f_str_filtro() As String
        Dim str_filtro As String = "1=1"
        If fec_fecha_ff.Texto <> "" Then
            str_filtro &= " and [fecha_ff] >= convert(smalldatetime, '" & Format(fec_fecha_ff.FechaSeleccionada, "dd/MM/yyyy") & "',103)"
        End If
        If fec_fecha_ff_bus.Texto <> "" Then
            ' The upper date is moved one day forward so visits during the whole last day are
            ' kept. For example, an end date of 15/03 gives "< 16/03 00:00".
            str_filtro &= " and [fecha_ff] < convert(smalldatetime, '" & Format(fec_fecha_ff_bus.FechaSeleccionada.AddDays(1), "dd/MM/yyyy") & "',103)"
        End If

        If bus_equipo.ValorSeleccionado > 0 Then
            str_filtro &= " and cnt_contratoequipo_id_equipo=" & bus_equipo.ValorSeleccionado
        End If

        If bus_zona.ValorSeleccionado > 0 Then
            str_filtro &= " and gen_zona_id=" & bus_zona.ValorSeleccionado
        End If

        If bus_tempario.ValorSeleccionado > 0 Then
            str_filtro &= " and [id_catalogo.tempario]=" & bus_tempario.ValorSeleccionado
        End If

        ' The filter depends on the selected index, not on the item values. The item order in
        ' s_enlazar must stay all, manual, automatic.
        Select Case rbl_modo.SelectedIndex
            Case 0
                str_filtro &= " and  1=1"
            Case 1
                str_filtro &= " and id_contratoDetalleVisita=0"
            Case 2
                str_filtro &= " and id_contratoDetalleVisita>0"
        End Select

        Return str_filtro
    End Function
    ''' <summary>
    ''' Opens the create popup and passes it the contract id; the parameter is a String, so the
    ''' integer is converted.
    ''' </summary>
    Protected Sub bti_nuevo_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles bti_nuevo.Click
        s_propiedadesPopup("cnt/pop_crearVisita.ascx", f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "pop_crearVisita"), a_int_idRegistro)
    End Sub
    ''' <summary>
    ''' Sets up the single popup owned by the page and makes it visible last. The page must be a
    ''' FormularioASPX, or the casts throw.
    ''' </summary>
    Private Sub s_propiedadesPopup(ByVal p_str_control As String, ByVal p_str_titulo As String, ByVal p_str_parametro As String)
        CType(Page, FormularioASPX).popup.a_bol_mostrarSAMM = False
        CType(Page, FormularioASPX).popup.a_bol_abreDesdeTab = True
        CType(Page, FormularioASPX).popup.a_str_control = p_str_control
        CType(Page, FormularioASPX).popup.a_str_titulo = p_str_titulo
        CType(Page, FormularioASPX).popup.a_str_parametro = p_str_parametro
        CType(Page, FormularioASPX).popup.a_bol_visible = True
    End Sub

    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles bti_eliminar.Click
        ' The grid refreshes here, before the user confirms in the popup; the refresh after
        ' deletion comes from s_aceptarPopup.
        s_propiedadesPopup("cnt/pop_eliminarVisita.ascx", f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "pop_eliminarVisita"), a_int_idVisita)
        s_actualizar()
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Event subscriptions are not kept between requests, so the handler is attached again on
        ' every load, including postbacks.
        AddHandler CType(Page, FormularioASPX).popup.aceptar, AddressOf s_aceptarPopup
    End Sub
    Protected Sub s_aceptarPopup(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim str_control As String = CType(sender, popup).a_str_control
        ' Any popup whose control path starts with "cnt/pop_" (create, delete or detail) clears
        ' the selection, returns to the first page and reloads the grid. Popups with other paths
        ' are ignored here.
        If str_control.StartsWith("cnt/pop_") Then
            a_int_idVisita = 0
            grd_visitas.PageIndex = 0
            s_actualizar()
        End If
    End Sub
    Protected Sub bti_editar_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles bti_editar.Click
        ' Without a selected visit the popup is not opened, but the grid is still refreshed.
        If a_int_idVisita > 0 Then
            s_propiedadesPopup("cnt/pop_detalleVisita.ascx", f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "pop_detalleVisita"), a_int_idVisita)
        End If
        s_actualizar()
    End Sub
    ''' <summary>
    ''' The column list for the visit query. When the work order number is 0, its prefix, number and
    ''' service hour meter come out as empty strings instead. The two provider columns are scalar
    ''' subqueries, so each must match at most one row per visit or SQL Server raises an error.
    ''' </summary>
    Private Function f_str_campos() As String
        Return "id,fecha_ff,case when doc_documento_ot_documento_numero=0 then '' else doc_documento_ot_prefijo end as doc_documento_prefijo,case when doc_documento_ot_documento_numero=0 then '' else CONVERT (VARCHAR(50), doc_documento_ot_documento_numero,128) end as doc_documento_documento_numero,dbo.f_horometrovisita(id) as horometro,case when doc_documento_ot_documento_numero=0 then '' else dbo.f_horometroservicio([id_documento.ot]) end as horometroOT,cnt_contratoequipo_id_equipo,[cat_catalogo.tempario_catalogo.tempario] as tempario, [id_catalogo.tempario] as id_tempario,[id_documento.ot] as id_ot,(select ter_tercero_proveedor_tercero from view_cnt_configContrato where id_contratoEquipo = view_cnt_visitaFija.id_contratoEquipo and [id_catalogo.tempario]=view_cnt_visitaFija.[id_catalogo.tempario]) as ProveedorConfigContrato,(select ter_tercero_servicio_tercero from view_cnt_contrato where id = view_cnt_visitaFija.cnt_contratoEquipo_id_contrato) as ProveedorContrato"
    End Function
    ''' <summary>
    ''' Runs the visit query for the current contract and adds three columns that the view does not
    ''' return, filled in memory from an equ_equipo object loaded for each row. Because f_str_filtro
    ''' never returns an empty string, the IIf always appends " and " plus the filter. For example,
    ''' contract 12, equipment 7 and mode manual give "cnt_contratoEquipo_id_contrato=12 and 1=1 …
    ''' and cnt_contratoequipo_id_equipo=7 and id_contratoDetalleVisita=0".
    ''' </summary>
    Public Function f_dtt_enlazarGrilla() As DataTable
        Dim str_filtro As String = f_str_filtro()
        Dim str_campos As String = f_str_campos()
        lbl_vista.Text = ""
        ' With equipment chosen, the contract-equipment link is read first. Only its first row is
        ' used, since both branches return during the first pass of the loop. If no link exists,
        ' the loop does not run and Nothing is returned, which binds an empty grid.
        If (bus_equipo.ValorSeleccionado > 0) Then
            Dim dtt_cnt_contratoEquipo As DataTable = tablas.f_dtt_ejecutarcomando("select * from cnt_contratoEquipo where id_contrato=" & a_int_idRegistro & "and id_equipo=" & bus_equipo.ValorSeleccionado & " ")
            For Each dtr_fila As DataRow In dtt_cnt_contratoEquipo.Rows
                If (dtt_cnt_contratoEquipo.Rows.Item(0).Item("active") = True) Then
                    Dim dtt_cnt_visitaFija As DataTable = cnt_visitaFija.f_dttcnt_visitaFijas("cnt_contratoEquipo_id_contrato=" & a_int_idRegistro & IIf(str_filtro = "", "", " and " & str_filtro), "fecha_ff", str_campos, f_str_empresaActual("cnt_visitaFija"))
                    dtt_cnt_visitaFija.Columns.Add("equ_equipo_equipo")
                    dtt_cnt_visitaFija.Columns.Add("fechaCreacion")
                    dtt_cnt_visitaFija.Columns.Add("id_equipo")
                    For Each dtr_fila2 As DataRow In dtt_cnt_visitaFija.Rows
                        Dim obj_equipo = New equ_equipo(dtr_fila2("cnt_contratoequipo_id_equipo"), f_int_usuarioActual())
                        dtr_fila2("equ_equipo_equipo") = obj_equipo.a_str_equipo
                        dtr_fila2("id_equipo") = obj_equipo.a_int_id
                        dtr_fila2("fechaCreacion") = dtt_cnt_contratoEquipo.Rows.Item(0)("fecha_ff")
                    Next
                    If a_int_idVisita = 0 Then
                        bti_editar.OnClientClick = ""
                        bti_eliminar.Enabled = False
                    End If
                    Return dtt_cnt_visitaFija
                Else
                    Dim dtt_cnt_visitaFija As DataTable = cnt_visitaFija.f_dttcnt_visitaFijas("cnt_contratoEquipo_id_contrato=" & a_int_idRegistro & IIf(str_filtro = "", "", " and " & str_filtro), "fecha_ff", str_campos, f_str_empresaActual("cnt_visitaFija"))
                    dtt_cnt_visitaFija.Columns.Add("equ_equipo_equipo")
                    dtt_cnt_visitaFija.Columns.Add("fechaCreacion")
                    dtt_cnt_visitaFija.Columns.Add("id_equipo")
                    lbl_vista.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas", "equipos_desafiliados")
                    For Each dtr_fila2 As DataRow In dtt_cnt_visitaFija.Rows
                        Dim obj_equipo = New equ_equipo(dtr_fila2("cnt_contratoequipo_id_equipo"), f_int_usuarioActual())
                        dtr_fila2("equ_equipo_equipo") = obj_equipo.a_str_equipo
                        dtr_fila2("fechaCreacion") = dtt_cnt_contratoEquipo.Rows.Item(0)("fecha_ff")
                        dtr_fila2("id_equipo") = obj_equipo.a_int_id
                    Next
                    If a_int_idVisita = 0 Then
                        bti_editar.OnClientClick = ""
                        bti_eliminar.Enabled = False
                    End If
                    Return dtt_cnt_visitaFija
                End If
            Next

        Else
            ' Without an equipment filter, fechaCreacion is added but left empty, because there is
            ' no single contract-equipment row to take it from.
            Dim dtt_cnt_visitaFija As DataTable = cnt_visitaFija.f_dttcnt_visitaFijas("cnt_contratoEquipo_id_contrato=" & a_int_idRegistro & IIf(str_filtro = "", "", " and " & str_filtro), "fecha_ff", str_campos, f_str_empresaActual("cnt_visitaFija"))
            dtt_cnt_visitaFija.Columns.Add("equ_equipo_equipo")
            dtt_cnt_visitaFija.Columns.Add("id_equipo")
            dtt_cnt_visitaFija.Columns.Add("fechaCreacion")
            For Each dtr_fila2 As DataRow In dtt_cnt_visitaFija.Rows
                Dim obj_equipo = New equ_equipo(dtr_fila2("cnt_contratoequipo_id_equipo"), f_int_usuarioActual())
                dtr_fila2("equ_equipo_equipo") = obj_equipo.a_str_equipo
                dtr_fila2("id_equipo") = obj_equipo.a_int_id
            Next
            If a_int_idVisita = 0 Then
                bti_editar.OnClientClick = ""
                bti_eliminar.Enabled = False
            End If
            Return dtt_cnt_visitaFija

        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Edit and delete are disabled before DataBind because binding raises RowDataBound, which may
    ''' enable delete again for the visit still stored in a_int_idVisita. The stored id itself is
    ''' not cleared here.
    ''' </summary>
    Protected Sub s_actualizar()
        grd_visitas.DataSource = f_dtt_enlazarGrilla()
        grd_visitas.SelectedIndex = -1
        bti_editar.Enabled = False
        bti_eliminar.Enabled = False
        grd_visitas.DataBind()
    End Sub

    Protected Sub grd_visitas_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles grd_visitas.PageIndexChanging
        ' The grid is bound by hand to a DataTable, so the new page index has to be set and the
        ' data bound again.
        grd_visitas.PageIndex = e.NewPageIndex
        s_actualizar()
    End Sub

    Protected Sub grd_visitas_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grd_visitas.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Clicking anywhere on a row posts back "Select$n", which raises SelectedIndexChanging
            ' for that row.
            e.Row.Attributes("OnClick") = Page.ClientScript.GetPostBackClientHyperlink(grd_visitas, "Select$" & e.Row.RowIndex)
            ' id_ot is compared as text; only rows linked to a work order get a link, which opens
            ' in a new window. stopPropagation stops the link click from also selecting the row.
            ' The template must contain lnk_doc.
            If CType(e.Row.DataItem, DataRowView)("id_ot") <> "0" Then
                Dim hpl_doc As HyperLink = e.Row.FindControl("lnk_doc")
                hpl_doc.Attributes("onclick") = "event.stopPropagation();"
                hpl_doc.Target = "_blank"
                hpl_doc.NavigateUrl = "../../forms/doc/doc_documento_ot.aspx?id=" & CType(e.Row.DataItem, DataRowView)("id_ot")
            End If
            ' This runs for each data row. After a rebind, delete is re-enabled only as on
            ' selection: a manual visit without a work order, and the role's delete permission.
            If a_int_idVisita > 0 Then

                ' The same visit is loaded again for every data row, so all rows give the same
                ' result.
                Dim obj_cnt_visita As New cnt_visitaFija(a_int_idVisita, f_int_usuarioActual)
                If obj_cnt_visita.a_int_id_contratoDetalleVisita = 0 And obj_cnt_visita.a_int_id_documento_ot = 0 Then
                    bti_eliminar.Enabled = f_bol_permisoCronograma(f_str_rolActual, "cnt_visitafija", "eliminar")
                Else
                    bti_eliminar.Enabled = False
                End If
            Else
                bti_editar.OnClientClick = ""
                bti_eliminar.Enabled = False
            End If
        End If
    End Sub

    Protected Sub grd_visitas_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles grd_visitas.SelectedIndexChanging
        ' Edit depends only on the role's permission. Delete also requires a manual visit
        ' (id_contratoDetalleVisita=0) that has no work order.
        bti_editar.Enabled = f_bol_permisoCronograma(f_str_rolActual, "cnt_visitafija", "editar")
        ' The id is taken from the lbl_id label in the clicked row of the current page and
        ' converted to Integer, so the label must hold a number.
        a_int_idVisita = CType(Me.grd_visitas.Rows(e.NewSelectedIndex).FindControl("lbl_id"), Label).Text
        If (a_int_idVisita > 0) Then

            Dim obj_cnt_visita As New cnt_visitaFija(a_int_idVisita, f_int_usuarioActual)
            If obj_cnt_visita.a_int_id_contratoDetalleVisita = 0 And obj_cnt_visita.a_int_id_documento_ot = 0 Then

                bti_eliminar.Enabled = f_bol_permisoCronograma(f_str_rolActual, "cnt_visitafija", "eliminar")
            Else
                bti_eliminar.Enabled = False
            End If
        Else
            bti_editar.OnClientClick = ""
            bti_eliminar.Enabled = False
        End If
    End Sub


    Protected Sub chk_desafiliados_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_desafiliados.CheckedChanged
        ' Checked shows every piece of equipment ever linked to the contract, including unlinked
        ' ones. Unchecked goes back to the active-only filter used in s_enlazar. The current
        ' selection is cleared either way.
        If chk_desafiliados.Checked Then
            bus_equipo.a_str_filtros = ("id in (select id_equipo from cnt_contratoEquipo where id_contrato=" & a_int_idRegistro & " group by id_equipo) **/**contrato**/**")
            bus_equipo.s_enlazar()
        Else
            bus_equipo.a_str_filtros = ("id in (select id_equipo from cnt_contratoEquipo where id_contrato=" & a_int_idRegistro & " and active=1 group by id_equipo) **/**contrato**/**")
            bus_equipo.s_enlazar()
        End If
    End Sub

End Class
