' Drives a popup that shows one fixed visit, or a group of them, with its equipment data, the
' catalog lines linked to it and the actions on it: editing the visit, changing prices and
' quantities, corrimiento of dates, adjusting the schedule, creating an OT and deleting the visit.
' The host passes a visit id, or a list of ids split by '|' or ',', to s_establecerParametro,
' which keeps the ids in ViewState and calls s_enlazarControles to load the visit and set up every
' section. Whether the visit already has an OT, kept in a_bol_tieneOT, decides which controls are
' editable and which OT links appear. On each postback Page_Load restores the parameter when the
' visit list is missing from ViewState, and Page_Load and PreRender both reapply the catalog type
' filter kept in the page popup's a_str_valorbus. Finished actions report back to the host through
' OnAceptar with a command name.
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports capadatos
Imports samm_logica
Imports samm_web

Partial Class controles_cnt_pop_detalleVisita
    Inherits Componente
#Region " Propiedades "
    '***************************************************************
    '* Descripcion: Propiedad para retornar el perfil del contexto
    '* Retorna    : Perfil del contexto actual
    '* Modificado : 2013/06/14
    '***************************************************************
    '
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Me.Context.Profile
        End Get
    End Property
    '***************************************************************
    '* Descripcion: Propiedad para retornar la instancia de la aplicacion
    '* Retorna    : Instancia de la aplicacion del contexto actual
    '* Modificado : 2011/03/01
    '***************************************************************
    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property
    '***************************************************************
    '* Descripcion: Propiedad para guardar las visitas Fijas
    '* Retorna    : visitas Fijas
    '* Modificado : 2013/12/02
    '***************************************************************
    '
    Private Property m_str_visitas() As String
        Get
            ' Comma-separated visit ids, e.g. '3,5,8' for a group or '3' for one visit, kept in
            ' ViewState so the corrimiento and OT loops reach every visit on later postbacks. It
            ' is Nothing until s_establecerParametro runs, which Page_Load uses to detect that the
            ' parameter must be applied again.
            Return Me.ViewState("m_str_visitas")
        End Get
        Set(ByVal value As String)
            Me.ViewState("m_str_visitas") = value
        End Set
    End Property
    '***************************************************************
    '* Descripcion: Propiedad para guardar el filtro temporal de catalogo
    '* Retorna    : filtro temporal de catalogo
    '* Modificado : 2013/07/29
    '***************************************************************
    '
    Private Property m_str_filtroCatalogo() As String
        Get
            ' Catalog type id last chosen to filter the bus_catalogo search; s_filtrocatalogo sets
            ' it and Page_Load clears it when the popup is hidden.
            Return Me.ViewState("m_str_filtroCatalogo")
        End Get
        Set(ByVal value As String)
            Me.ViewState("m_str_filtroCatalogo") = value
        End Set
    End Property
    '***************************************************************
    '* Descripcion: Propiedad para establecer si la pantalla tiene Orden de trabajo asociada a la visita
    '* Retorna    : Ninguno
    '* Modificado : 2013/04/15
    '***************************************************************
    '
    Private Property a_bol_tieneOT() As Boolean
        Get
            ' An unset ViewState entry is Nothing, which converts to False, so a visit counts as
            ' having no OT until s_enlazarControles stores the real value.
            Return Me.ViewState("a_bol_tieneOT")
        End Get
        Set(ByVal value As Boolean)
            Me.ViewState("a_bol_tieneOT") = value
        End Set
    End Property
#End Region

#Region "Eventos"
    '***************************************************************
    '* Descripcion : Evento RowDataBound del GridView grd_catalogo
    '* Retorna     : Ninguno
    '* Modificado  : 2012/09/17
    '***************************************************************
    '
    Protected Sub grd_catalogo_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grd_catalogo.RowDataBound
        ' Only data rows hold the price and quantity templates; header and footer rows would make
        ' FindControl return Nothing.
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim ftb_precios As AjaxControlToolkit.FilteredTextBoxExtender
            Dim txt_precios As TextBox

            ftb_precios = CType(e.Row.FindControl("ftb_precio"), AjaxControlToolkit.FilteredTextBoxExtender)
            ftb_precios.ValidChars = Aplicacion.f_str_validarCaracteres

            txt_precios = CType(e.Row.FindControl("txt_precio"), TextBox)
            ' The key handler gets the culture's currency decimal separator, so under a culture
            ' whose separator is ',' it reads return pulsaNumero(event,this.id,false,false,',').
            txt_precios.Attributes.Item("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" + System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator + "');"

            ' The same variable is reused for the quantity box, which gets the identical key
            ' handler.
            txt_precios = CType(e.Row.FindControl("txt_cantidad"), TextBox)
            txt_precios.Attributes.Item("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" + System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator + "');"
        End If

    End Sub

    '***************************************************************
    '* Descripcion : Evento RowDeleting del GridView grd_catalogo
    '* Retorna     : Ninguno
    '* Modificado  : 2012/09/17
    '***************************************************************
    '
    Protected Sub grd_catalogo_RowDeleting(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeleteEventArgs) Handles grd_catalogo.RowDeleting
        Dim lbl_id As Label

        ' The id comes from the row now in grd_catalogo.Rows, so the grid must still hold the rows
        ' bound on the previous request for e.RowIndex to point at the right record.
        lbl_id = CType(grd_catalogo.Rows.Item(e.RowIndex).FindControl("lbl_id"), Label)
        ' s_eliminar also rebinds the grid, so the deleted line vanishes in this same response.
        s_eliminar(CInt(lbl_id.Text))
    End Sub

    '***************************************************************
    '* Descripcion : Evento click de la busqueda bus_catalogo
    '* Retorna     : Ninguno
    '* Modificado  : 2013/07/29
    '***************************************************************
    '
    Protected Sub bus_catalogo_seleccionar(ByVal sender As Object, ByVal e As System.EventArgs) Handles bus_catalogo.seleccionar
        ' The chosen catalog id becomes a new line of this visit, then the grid is reloaded so it
        ' shows at once.
        s_insertar(bus_catalogo.ValorSeleccionado)
        s_mostrarCatalogoAsociado()
    End Sub

    '***************************************************************
    '* Descripcion : Evento Click del bti_aceptar
    '* Retorna     : Ninguno
    '* Modificado  : 2013/11/11
    '***************************************************************
    '
    Protected Sub bti_aceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_aceptar.Click
        s_actualizarValores()
    End Sub
    '***************************************************************
    '* Descripcion : Evento Click del bti_agregarOT
    '* Retorna     : Ninguno
    '* Modificado  : 2013/11/11
    '***************************************************************
    '
    Protected Sub bti_agregarOT_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_agregarOT.Click
        ' s_crearOT creates and approves a new OT and links each listed visit to it.
        s_crearOT()
    End Sub
    '***************************************************************
    '* Descripcion : Evento Click del bti_corrimiento
    '* Retorna     : Ninguno
    '* Modificado  : 2013/12/02
    '***************************************************************
    '
    Protected Sub bti_corrimiento_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_corrimiento.Click
        Dim l_str_mensaje As String
        ' An empty string means every corrimiento record was saved.
        l_str_mensaje = f_str_ejecutarCorrimiento()
        If l_str_mensaje = "" Then
            ' Only the success path raises OnAceptar, with the command name 'corrimiento'.
            MyBase.OnAceptar(Me, New CommandEventArgs("corrimiento", True))
        Else
            ' Errors are prefixed with the generic save error text and shown in lbl_mensaje, and
            ' the host is not notified.
            l_str_mensaje = Resources.res_mensajes.errorGuardar + ": " + l_str_mensaje
            lbl_mensaje.Text = l_str_mensaje
        End If
        ' The edit message is cleared in both cases so an older edit result is not shown beside
        ' the corrimiento result.
        lbl_mensajeEditarVisita.Text = ""

    End Sub

    '***************************************************************
    '* Descripcion : Evento click del bti_ajustarCronograma
    '* Retorna     : Ninguno
    '* Modificado  : 2014/03/20
    '***************************************************************
    '
    Protected Sub bti_ajustarCronograma_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_ajustarCronograma.Click
        Dim l_obj_contratoEquipo As capadatos.samm_datos.cnt_contratoEquipo
        ' The visibility of tbl_infoHorometro, set by s_inicializarAjustarCronograma, picks the
        ' path: equipment that handles horometro sends the reading date, average and horometro
        ' typed by the user, any other equipment sends its contract equipment record.
        If tbl_infoHorometro.Visible Then
            ' CDbl follows the current culture and throws on text that is not a number, so the
            ' promedio and horometro boxes must hold valid numbers.
            Contrato.s_ajustarCronograma(
                a_int_idRegistro, web.f_int_usuarioActual, fec_fecha_lectura.FechaSeleccionada,
                CDbl(txt_promedio.Text), CDbl(txt_horometro.Text), False, web.f_str_licencia(True), web.f_str_empresaActual("cat_catalogo.tempario"),
                web.f_str_empresaActual("equ_equipo"), web.f_str_empresaActual("cnt_contrato")
            )
        Else
            ' The visit is loaded only to read its contract equipment id, which then loads the
            ' cnt_contratoEquipo record this overload needs.
            l_obj_contratoEquipo = New samm_datos.cnt_contratoEquipo((New samm_datos.cnt_visitaFija(a_int_idRegistro, -1)).a_int_id_contratoEquipo, -1)
            Contrato.s_ajustarCronograma(
                l_obj_contratoEquipo, web.f_int_usuarioActual, False, -1, web.f_str_licencia(True),
                web.f_str_empresaActual("cat_catalogo.tempario"), web.f_str_empresaActual("equ_equipo"),
                web.f_str_empresaActual("cnt_contrato")
            )
        End If
        ' The popup closes after either path and no result message is shown.
        a_obj_pop.a_bol_visible = False
    End Sub

    '***************************************************************
    '* Descripcion : Evento Click del bti_editarVisita
    '* Retorna     : Ninguno
    '* Modificado  : 2014/01/22
    '***************************************************************
    '
    Protected Sub bti_editarVisita_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_editarVisita.Click
        s_editarVisita()
    End Sub
#End Region

#Region "Metodos"

    '************************************************************************************
    '* Descripción: Establecemos el parámetro que define a la visita Fija o visita fijas 
    '*              para mostrar su información
    '* Retorna:     ninguno
    '* Modificado : 2013/12/02
    '************************************************************************************
    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        MyBase.s_establecerParametro(p_str)
        Dim l_dtt_visitaFija As DataTable
        Dim l_lbl_tempario As New Label
        Dim l_str_filtro As String = ""
        ' The popup keeps the raw parameter so Page_Load can apply it again on a postback whose
        ' ViewState has no visit list.
        a_obj_pop.a_str_parametro = p_str
        ' Any '|' or ',' marks a list of visits, e.g. '3|5,8' is normalized to '3,5,8' and all
        ' three rows are loaded; a plain value is taken as one id.
        If p_str IsNot Nothing AndAlso (p_str.Contains("|") Or p_str.Contains(",")) Then
            Dim l_str_ids As String = f_str_listaIds(p_str)
            l_dtt_visitaFija = samm_datos.cnt_visitaFija.f_dttcnt_visitaFijas("id in (" & l_str_ids & ")",
                        "", "", web.f_str_empresaActual)
            ' The normalized list, not the raw parameter, is stored so later Split(",") calls see
            ' only commas.
            m_str_visitas = l_str_ids
            ' Removing the label added by an earlier call keeps the tempario list from stacking
            ' when the parameter is applied again.
            If td_listadoTemparios.Controls.Count = 1 Then
                td_listadoTemparios.Controls.RemoveAt(0)
            End If
            For Each l_drw As DataRow In l_dtt_visitaFija.Rows
                ' Each visit adds its tempario name and a line break, so the cell lists one
                ' tempario per line.
                l_lbl_tempario.Text &= l_drw.Item("cat_catalogo.tempario_catalogo.tempario") & "</br>"
            Next
            td_listadoTemparios.Controls.Add(l_lbl_tempario)
            td_listadoTemparios.Style.Item("padding") = "5px"
            ' The first row read becomes the record that drives every section; the query must find
            ' at least one visit for Rows(0) to exist.
            a_int_idRegistro = CInt(l_dtt_visitaFija.Rows(0).Item("id"))
            ' With several visits the tempario picker is replaced by the read-only list of their
            ' temparios.
            bus_tempario.Visible = False
            td_listadoTemparios.Visible = True
        Else
            ' A single id is stored as given in m_str_visitas, so the loops in
            ' f_str_ejecutarCorrimiento and s_crearOT still run once for it.
            a_int_idRegistro = CInt(p_str)
            m_str_visitas = p_str
            bus_tempario.Visible = True
            td_listadoTemparios.Visible = False
        End If
        s_enlazarControles()
    End Sub
    '***************************************************************
    '* Descripcion: Enlazar los controles del pop 
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/04/08
    '***************************************************************
    '
    Private Sub s_enlazarControles()
        ' An id of zero or less leaves every control as it was.
        If a_int_idRegistro > 0 Then
            Dim l_obj_visita As New samm_datos.cnt_visitaFija(a_int_idRegistro, web.f_int_usuarioActual)
            ' a_bol_tieneOT must be set before the calls below, because the date, catalog and OT
            ' sections read it to choose between editable and read-only views.
            a_bol_tieneOT = l_obj_visita.a_int_id_documento_ot > 0
            s_mostrarControles()
            s_inicializarControles(l_obj_visita)
            s_mostrarInfoBasica(l_obj_visita)
            s_mostrarFechaOT(l_obj_visita)
            s_mostrarCatalogoAsociado()
            s_controlCrearOT(l_obj_visita)
            ' This can only keep or remove the enabled state of bti_agregarOT, because one of its
            ' conditions is that the button is already enabled.
            s_mostrarControlCrearOT(l_obj_visita)
            s_inicializarAjustarCronograma(l_obj_visita)
            ' Deletion is offered only for visits with no cnt_contratoDetalleVisita link (id 0).
            bti_eliminar.Visible = l_obj_visita.a_int_id_contratoDetalleVisita = 0
            ' The reports grid is filled for the visit's OT; the returned text is not used here.
            f_str_reportesOT(l_obj_visita.a_int_id_documento_ot)
        End If

    End Sub
    '***************************************************************
    '* Descripcion: Inicializar controles
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2015/02/25
    '***************************************************************
    '
    Private Sub s_inicializarControles(ByVal p_obj_visita As samm_datos.cnt_visitaFija)
        chb_corrimientoSiguientesVisitas.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "corrimientoSiguientesVisitas")
        chb_unicavisita.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "unica_visita")
        pan_editarVisita.GroupingText = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "editarDatosVisita")
        lbl_visita.Text = web.f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_visitafija_visitafija")
        txt_visitafija.Text = p_obj_visita.a_str_visitaFija
        bus_tempario.a_str_tabla = "cat_catalogo.tempario"
        bus_tempario.s_enlazar()
        ' The horometro extender gets the culture's currency decimal separator as its valid
        ' characters, and when that separator is ',' the box also gets the pulsaNumero key
        ' handler.
        ftb_horometro.ValidChars = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
        If ftb_horometro.ValidChars = "," Then
            txt_horometro.Attributes.Item("onkeypress") = "javascript:pulsaNumero(event,this.id);"
        End If
        ' The single-visit option starts checked, so an edit touches only this visit unless the
        ' user clears it.
        chb_unicavisita.Checked = True
        ' Visits not generated por trabajo may shift later visits; when such a visit has no
        ' contract detail (id 0), the single-visit box is locked in its checked state.
        If Not p_obj_visita.a_bol_esPorTrabajo Then
            chb_corrimientoSiguientesVisitas.Enabled = True
            If p_obj_visita.a_int_id_contratoDetalleVisita = 0 Then
                chb_unicavisita.Enabled = False
            End If
        Else
            ' Por trabajo visits can neither shift later visits nor change tempario.
            chb_corrimientoSiguientesVisitas.Enabled = False
            bus_tempario.a_bol_deshabilitar = True
        End If
        ' Once an OT exists the visit can no longer be edited, so the edit button and the
        ' single-visit box are hidden.
        bti_editarVisita.Visible = p_obj_visita.a_int_id_documento_ot = 0
        chb_unicavisita.Visible = p_obj_visita.a_int_id_documento_ot = 0
        ' The confirm runs in the browser; cancelling returns false and stops the postback.
        bti_agregarOT.OnClientClick = "if(!confirm('" & Resources.res_mensajes.confirmarCambio & "'))return false;"
        bti_ajustarCronograma.OnClientClick = "if(!confirm('" & Resources.res_mensajes.confirmarCambio & "'))return false;"
        ' Permissions come from the current role: 'ajustarCronograma' governs the schedule and
        ' corrimiento buttons, 'editar' governs saving prices and editing the visit.
        bti_ajustarCronograma.Enabled = Contrato.f_bol_permisoCronograma(CInt(web.f_str_rolActual), "cnt_visitafija", "ajustarCronograma")
        bti_aceptar.Enabled = Contrato.f_bol_permisoCronograma(CInt(web.f_str_rolActual), "cnt_visitafija", "editar")
        bti_editarVisita.Enabled = Contrato.f_bol_permisoCronograma(CInt(web.f_str_rolActual), "cnt_visitafija", "editar")
        bti_corrimiento.Enabled = Contrato.f_bol_permisoCronograma(CInt(web.f_str_rolActual), "cnt_visitafija", "ajustarCronograma")
        bti_agregarOT.ToolTip = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "generarOt")

    End Sub
    '*******************************************************************************************
    '* Descripcion : Editar una visita, se envian datos modificados para su actualizacion
    '* Parametros  : 
    '* Retorno     : Ninguno
    '* Modificado  : 2014/01/22
    '*******************************************************************************************
    '
    Public Sub s_editarVisita()
        ' The visit is reloaded from storage rather than reused from binding, and nothing is saved
        ' when it already has an OT.
        Dim l_obj_visita As New samm_datos.cnt_visitaFija(a_int_idRegistro, web.f_int_usuarioActual)
        If l_obj_visita.a_int_id_documento_ot = 0 Then
            ' Errors of the other visits are kept and shown with the result of this one.
            Dim l_str_errores As String = ""
            l_obj_visita.a_str_visitaFija = txt_visitafija.Text
            ' Por trabajo visits only get the new name; their tempario stays as it was.
            If Not l_obj_visita.a_bol_esPorTrabajo Then
                ' Checked means only this visit changes its tempario.
                If chb_unicavisita.Checked Then
                    l_obj_visita.a_int_id_catalogo_tempario = bus_tempario.ValorSeleccionado
                Else
                    ' The query runs while the visit still has its old tempario, so it finds every
                    ' visit of the same contract equipment on that tempario, e.g. all visits of
                    ' contract equipment 12 with tempario 4 move to the newly chosen one.
                    Dim l_dtt_visitas As DataTable = samm_datos.cnt_visitaFija.f_dttcnt_visitaFijas("id_contratoEquipo=" & l_obj_visita.a_int_id_contratoEquipo & " and [id_catalogo.tempario]= " & l_obj_visita.a_int_id_catalogo_tempario, "", "id,[id_catalogo.tempario]", web.f_str_empresaActual)
                    Dim l_obj_visitaUnica As samm_datos.cnt_visitaFija
                    For Each l_drw_visita As DataRow In l_dtt_visitas.Rows
                        l_obj_visitaUnica = New samm_datos.cnt_visitaFija(CInt(l_drw_visita.Item("id")), web.f_int_usuarioActual)
                        l_obj_visitaUnica.a_str_visitaFija = txt_visitafija.Text
                        l_obj_visitaUnica.a_int_id_catalogo_tempario = bus_tempario.ValorSeleccionado
                        l_str_errores &= l_obj_visitaUnica.f_strActualizar(Nothing)
                    Next
                    ' The visit itself gets the same values and is saved last; its save result
                    ' follows the other visits' errors in the label.
                    l_obj_visita.a_int_id_catalogo_tempario = bus_tempario.ValorSeleccionado
                End If
            End If
            lbl_mensajeEditarVisita.Text = l_str_errores & l_obj_visita.f_strActualizar(Nothing)
            ' An empty label means every save returned no message, so the success text replaces
            ' it.
            If lbl_mensajeEditarVisita.Text = "" Then
                lbl_mensajeEditarVisita.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "actualizacionSatisfactoria")
            End If
        End If
    End Sub
    '***************************************************************
    '* Descripcion: Mostrar Controles
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/12/02
    '***************************************************************
    '
    Private Sub s_mostrarControles()
        ' The type picker writes its choice into the hidden field hdi_tipocatalogo, which
        ' s_filtrocatalogo reads to filter bus_catalogo.
        bus_tipoCatalogo.a_str_hidenSeleccionado = hdi_tipocatalogo.ClientID
        bus_tipoCatalogo.s_enlazar()
        bus_catalogo.s_enlazar()
    End Sub
    '***************************************************************
    '* Descripcion: Mostrar el control para validar asociar visita con OT
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/05/14
    '***************************************************************
    '
    Private Sub s_mostrarControlCrearOT(ByVal p_obj_visita As samm_datos.cnt_visitaFija)
        Dim l_obj_seguridad As samm_logica.Seguridad
        ' And does not short-circuit, so Contrato's check always runs; the button stays enabled
        ' only if the visit passes that check, it was already enabled and the role may create
        ' doc_documento_ot.
        If samm_logica.Contrato.f_bol_validarCrear_OT(p_obj_visita) And bti_agregarOT.Enabled Then
            l_obj_seguridad = New samm_logica.Seguridad
            l_obj_seguridad.s_setPermisos(CInt(web.f_str_rolActual))
            bti_agregarOT.Enabled = l_obj_seguridad.f_bln_tienePermiso("doc_documento_ot", "crear")
            lbl_mensajecontrato.Text = ""
        Else
            bti_agregarOT.Enabled = False
            ' The noSubtipo hint is written only when no OT is linked; otherwise the label keeps
            ' its current text.
            If Not a_bol_tieneOT Then
                lbl_mensajecontrato.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "noSubtipo")
            End If
        End If
    End Sub
    '***************************************************************
    '* Descripcion: Mostrar el catalogo asociado a una ctn_visitaFija
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2014/03/04
    '***************************************************************
    '
    Private Sub s_mostrarCatalogoAsociado()
        Dim l_dtt_catalogos As DataTable
        ' Only active lines are listed, which is why the soft delete in s_eliminar removes a line
        ' from the grid.
        l_dtt_catalogos = samm_datos.cnt_visitaFija_catalogo.f_dttcnt_visitaFija_catalogos("active=1 and  id_visitaFija=" & a_int_idRegistro, "", "id,id_catalogo,cat_catalogo_catalogo as catalogo,precio,cantidad", web.f_str_empresaActual("cnt_visitaFija"))
        grd_catalogo.DataSource = l_dtt_catalogos
        grd_catalogo.DataBind()

        ' With an OT the catalog becomes read-only: both pickers are disabled, the save button is
        ' hidden and so is the fifth grid column.
        If a_bol_tieneOT Then
            bus_tipoCatalogo.a_bol_deshabilitar = True
            bus_catalogo.a_bol_deshabilitar = True
            bti_aceptar.Visible = False
            grd_catalogo.Columns.Item(4).Visible = False
        Else
            bus_tipoCatalogo.a_bol_deshabilitar = False
            bus_catalogo.a_bol_deshabilitar = False
            bti_aceptar.Visible = True
            grd_catalogo.Columns.Item(4).Visible = True
        End If
    End Sub
    '***************************************************************
    '* Descripcion: Mostrar la fecha en que se creara la OT para la ventana actual
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/12/02
    '***************************************************************
    '
    Private Sub s_mostrarFechaOT(ByVal p_obj_visita As samm_datos.cnt_visitaFija)
        ' The corrimiento panel is shown only while no OT exists, and its date starts at the
        ' visit's a_dat_fecha_ff.
        If Not a_bol_tieneOT Then
            pnl_corrimiento.Visible = True
            fec_fechaOT.FechaSeleccionada = p_obj_visita.a_dat_fecha_ff
        Else
            pnl_corrimiento.Visible = False
        End If
    End Sub

    '***************************************************************
    '* Descripcion: Mostrar informacion basica
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/03/08
    '***************************************************************
    '
    Private Sub s_mostrarInfoBasica(ByVal p_obj_visita As samm_datos.cnt_visitaFija)
        Dim l_obj_equipo As samm_datos.equ_equipo
        Dim l_obj_catalogoEquipo As samm_datos.cat_catalogo
        Dim l_obj_tercero As samm_datos.ter_tercero
        Dim l_obj_sucursal As samm_datos.ter_sucursal
        ' Data is read through a chain: the contract equipment gives the equipment, which gives
        ' its catalog, tercero and sucursal.
        Dim l_obj_cntEquipo As New samm_datos.cnt_contratoEquipo(p_obj_visita.a_int_id_contratoEquipo, web.f_int_usuarioActual)
        l_obj_equipo = New samm_datos.equ_equipo(l_obj_cntEquipo.a_int_id_equipo, web.f_int_usuarioActual)
        lbl_equipo.Text = l_obj_equipo.a_str_equipo_serial
        l_obj_catalogoEquipo = New samm_datos.cat_catalogo(l_obj_equipo.a_int_id_catalogo_equipo, web.f_int_usuarioActual)
        lbl_equipo.ToolTip = l_obj_catalogoEquipo.a_str_catalogo & " - " & l_obj_equipo.a_str_equipo
        lbl_horometro.Text = p_obj_visita.a_dbl_horometro
        l_obj_tercero = New samm_datos.ter_tercero(l_obj_equipo.a_int_id_tercero, web.f_int_usuarioActual)
        lbl_tercero.Text = l_obj_tercero.a_str_tercero
        l_obj_sucursal = New samm_datos.ter_sucursal(l_obj_equipo.a_int_id_sucursal, web.f_int_usuarioActual)
        lbl_sucursal.Text = l_obj_sucursal.a_str_sucursal

        lbl_fecha.Text = p_obj_visita.a_dat_fecha_ff
        ' The picker is set to the id of the loaded cat_catalogo_tempario record rather than to
        ' the raw id on the visit.
        bus_tempario.ValorSeleccionado = (New samm_datos.cat_catalogo_tempario(p_obj_visita.a_int_id_catalogo_tempario, web.f_int_usuarioActual)).a_int_id
    End Sub
    '***************************************************************
    '* Descripcion: Insertar un registro de visita catálogo
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/04/11
    '***************************************************************
    '
    Private Sub s_insertar(ByVal p_int_idCatalogo As Integer)
        ' The new line carries only the catalog and visit ids; price and quantity are not set here
        ' and are edited later in the grid.
        Dim l_obj_catalogo As New samm_datos.cnt_visitaFija_catalogo(web.f_int_usuarioActual)
        l_obj_catalogo.a_int_id_catalogo = p_int_idCatalogo
        l_obj_catalogo.a_int_id_visitaFija = a_int_idRegistro
        l_obj_catalogo.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("cnt_visitaFija"), Nothing)

    End Sub
    '***************************************************************
    '* Descripcion: Eliminar el registro seleccionado
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/04/11
    '***************************************************************
    '
    Private Sub s_eliminar(ByVal p_int_idVisitaCatalogo As Integer)
        ' Deletion is a soft delete: the record is marked inactive and saved through f_strActivar,
        ' then the grid is reloaded.
        Dim l_obj_catalogo As New samm_datos.cnt_visitaFija_catalogo(p_int_idVisitaCatalogo, web.f_int_usuarioActual)
        l_obj_catalogo.a_bol_active = False
        l_obj_catalogo.f_strActivar(Nothing)
        s_mostrarCatalogoAsociado()
    End Sub
    '***************************************************************
    '* Descripcion: Actualizar las cantidades o los precios
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/04/11
    '***************************************************************
    '
    Private Sub s_actualizarValores()
        Dim l_obj_catalogo As samm_datos.cnt_visitaFija_catalogo
        Dim l_lbl_id As Label
        Dim l_txt_valor As TextBox
        Dim l_str_errores As String = ""
        ' Every row is saved, changed or not, and an error in one row does not stop the rest.
        For Each l_gvr_fila As GridViewRow In grd_catalogo.Rows
            l_lbl_id = CType(l_gvr_fila.FindControl("lbl_id"), Label)
            ' Each record is reloaded by the id in lbl_id and gets the typed cantidad and precio,
            ' converted from text to Double under the current culture.
            l_obj_catalogo = New samm_datos.cnt_visitaFija_catalogo(CInt(l_lbl_id.Text), web.f_int_usuarioActual)
            l_txt_valor = CType(l_gvr_fila.FindControl("txt_cantidad"), TextBox)
            l_obj_catalogo.a_dbl_cantidad = l_txt_valor.Text
            l_txt_valor = CType(l_gvr_fila.FindControl("txt_precio"), TextBox)
            l_obj_catalogo.a_dbl_precio = l_txt_valor.Text
            l_str_errores &= l_obj_catalogo.f_strActualizar(Nothing)
        Next
        ' The label shows the errors of the updates, empty when every row saved.
        lbl_mensajeEditarVisita.Text = l_str_errores
    End Sub
    '***************************************************************
    '* Descripcion: Mostrar el control para crear una OT asociada a la pantalla
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/07/29
    '***************************************************************
    '
    Private Sub s_controlCrearOT(ByVal p_obj_visita As samm_datos.cnt_visitaFija)
        ' Without an OT the creation controls are shown and the OT link and print button hidden;
        ' with one it is the reverse, and link and print point to that OT.
        If Not a_bol_tieneOT Then
            bti_agregarOT.Visible = True
            chb_otrosEquipos.Visible = True
            lnk_nuevaOT.Visible = False
            bti_formatoImpresion.Enabled = False
            bti_formatoImpresion.Visible = False
        Else
            Dim l_obj_orden As New samm_datos.doc_documento_ot(p_obj_visita.a_int_id_documento_ot, -1)

            bti_agregarOT.Visible = False
            chb_otrosEquipos.Visible = False
            lnk_nuevaOT.Visible = True
            bti_formatoImpresion.Visible = True
            bti_formatoImpresion.Enabled = True
            ' The link text joins prefix and number with '-', e.g. prefix 'AB' and number 15 give
            ' 'AB-15'.
            lnk_nuevaOT.Text = l_obj_orden.a_str_prefijo & "-" & l_obj_orden.a_int_documento_numero
            lnk_nuevaOT.NavigateUrl = ("../../forms/doc/doc_documento_ot.aspx?id=" & l_obj_orden.a_int_id)
            bti_formatoImpresion.Width = 28
            ' The print button opens the OT in a new window through popup_ventanaNuevo and returns
            ' false so no postback happens.
            bti_formatoImpresion.OnClientClick = "javascript:popup_ventanaNuevo('doc_documento_ot','imp',null,null,'&id=" & l_obj_orden.a_int_id & "');return false;"
        End If
    End Sub

    '***************************************************************
    '* Descripcion: Insertar items a la orden de trabajo
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/05/13
    '***************************************************************
    '
    Private Sub s_insertarItemsOT(ByVal p_obj_visita As samm_datos.cnt_visitaFija, ByVal p_obj_ot As samm_datos.doc_documento_ot)
        Dim l_obj_documento As samm_logica.Documento
        Dim l_str_mensaje As String = ""

        l_obj_documento = New samm_logica.Documento
        ' Three steps run in order: the visit's contract items are added to the OT, the document
        ' detail is saved, then the document is totalized; each step's message is appended.
        l_str_mensaje += l_obj_documento.f_str_insertarItemContrato(p_obj_visita, p_obj_ot, web.f_str_licencia(True), web.f_str_empresaActual("doc_itemDocumento"), web.f_int_usuarioActual)
        l_str_mensaje += samm_logica.Documento.f_str_guardarDetalleDocumento(p_obj_ot.a_int_id, web.f_str_licencia(True), web.f_str_empresaActual("doc_documento"), web.f_int_usuarioActual, p_obj_ot.a_int_id_tipodocumento)
        l_str_mensaje += samm_logica.Documento.f_str_totalizarDocumento(p_obj_ot.a_int_id, True, web.f_str_empresaActual("doc_documento"), web.f_int_usuarioActual)
        ' The label is overwritten rather than appended, so it is empty only when all three steps
        ' return no message, which f_str_agregarOTaVisita checks to decide whether to go on.
        lbl_mensaje.Text = l_str_mensaje
    End Sub
    '***************************************************************
    '* Descripcion: Inicializar aspectos de la subpestaña Ajustar cronogramas
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2014/03/20
    '***************************************************************
    '
    Private Sub s_inicializarAjustarCronograma(ByVal p_obj_visita As samm_datos.cnt_visitaFija)
        Dim l_obj_cntEquipo As New samm_datos.cnt_contratoEquipo(p_obj_visita.a_int_id_contratoEquipo, web.f_int_usuarioActual)
        Dim l_obj_equipo As New samm_datos.equ_equipo(l_obj_cntEquipo.a_int_id_equipo, web.f_int_usuarioActual)
        ' The contract detail decides whether schedule adjustment applies: only por trabajo
        ' details show the panel.
        Dim l_obj_cntVisita As New samm_datos.cnt_contratoDetalleVisita(p_obj_visita.a_int_id_contratoDetalleVisita, web.f_int_usuarioActual)
        lbl_ajustarManuales.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarManuales")
        ' The radio list must hold at least two items, one for adjusting by horometro and one by
        ' date.
        rbl_ajustarManuales.Items.Item(0).Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarPorHorometro")
        rbl_ajustarManuales.Items.Item(1).Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarPorFecha")
        If l_obj_cntVisita.a_bol_porTrabajo Then
            pnl_ajustarCronograma.Visible = True
            ' Equipment whose catalog handles horometro gets its last reading date, the contract
            ' equipment's average and its current horometro filled in; bti_ajustarCronograma_Click
            ' reads them back.
            If samm_logica.Equipo.f_bol_manejaHorometro(l_obj_equipo.a_int_id_catalogo_equipo) Then
                tbl_infoHorometro.Visible = True
                fec_fecha_lectura.FechaSeleccionada = samm_logica.Equipo.f_dat_fechaUltimaLectura(l_obj_equipo.a_int_id, l_obj_equipo.f_str_getEid())
                txt_promedio.Text = l_obj_cntEquipo.a_dbl_promedio
                txt_horometro.Text = l_obj_equipo.a_dbl_horometroActual
            Else
                tbl_infoHorometro.Visible = False
            End If
        Else
            pnl_ajustarCronograma.Visible = False
        End If
    End Sub
    '***************************************************************
    '* Descripcion: Ejecutar el corrimiento de una visita individual sobre fechas
    '* Parametros:  Ninguno
    '* Retorna:     Cadena de los mensajes que provengan de la insercion de corrimientos
    '* Modificado:  2013/12/02
    '***************************************************************
    '
    Private Function f_str_ejecutarCorrimiento() As String
        Dim l_str_mensaje As String = ""
        Dim l_obj_visita As samm_datos.cnt_visitaFija
        Dim l_obj_corrimiento As samm_datos.cnt_corrimientoVisitaFija
        ' Each id in m_str_visitas is shifted on its own, e.g. '3,5' runs the loop for visit 3 and
        ' then visit 5.
        For Each l_str_visita As String In Me.m_str_visitas.Split(",")
            l_obj_visita = New samm_datos.cnt_visitaFija(CInt(l_str_visita), web.f_int_usuarioActual)
            l_obj_corrimiento = New samm_datos.cnt_corrimientoVisitaFija(web.f_int_usuarioActual)
            ' The corrimiento record takes the date of the visit as it was loaded, before
            ' Contrato.f_str_ejecutarCorrimiento moves it, so the original date is kept.
            l_obj_corrimiento.a_int_id_visitaFija = l_obj_visita.a_int_id
            l_obj_corrimiento.a_dat_fechaOriginal_ff = l_obj_visita.a_dat_fecha_ff
            ' The flags for shifting this visit and the following ones, and the new date from
            ' fec_fechaOT, go to Contrato; only the insert messages below are collected.
            Contrato.f_str_ejecutarCorrimiento(
                chb_corrimiento.Checked, chb_corrimientoSiguientesVisitas.Checked, CInt(l_str_visita),
                web.f_int_usuarioActual, fec_fechaOT.FechaSeleccionada, web.f_str_licencia(True), web.f_str_empresaActual
            )
            l_str_mensaje += l_obj_corrimiento.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("cnt_visitaFija"), Nothing)
        Next
        Return l_str_mensaje
    End Function
    '***************************************************************
    '* Descripcion: Filtrar catalogo por tipo de catalogo
    '* Parametros:  Ninguno
    '* Retorna:     Ninguno
    '* Modificado:  2013/07/29
    '***************************************************************
    '
    Private Sub s_filtrocatalogo()
        ' a_str_valorbus holds 'pickerClientId|typeId'; when the hidden field has a value that
        ' differs from it, the hidden value is used and a_str_valorbus is rewritten, so the choice
        ' outlives requests where the hidden field is empty.
        If CType(Page, samm_web.FormularioASPX).popup.a_str_valorbus <> "" And hdi_tipocatalogo.Value <> "" Then
            If CType(Page, samm_web.FormularioASPX).popup.a_str_valorbus <> hdi_tipocatalogo.Value Then
                m_str_filtroCatalogo = hdi_tipocatalogo.Value
                CType(Page, samm_web.FormularioASPX).popup.a_str_valorbus = bus_tipoCatalogo.ClientID & "|" & hdi_tipocatalogo.Value
            Else
                ' Split("|")(1) needs a '|' in a_str_valorbus, as written by the branch above.
                m_str_filtroCatalogo = CType(Page, samm_web.FormularioASPX).popup.a_str_valorbus.Split("|")(1)
            End If
            If m_str_filtroCatalogo <> "" Then
                ' A type id of 7 gives the filter 'cat_subtipoCatalogo_id_tipoCatalogo=7', and the
                ' picker is rebound to apply it.
                bus_catalogo.a_str_filtroTemporal = "cat_subtipoCatalogo_id_tipoCatalogo=" & f_str_idNumerico(m_str_filtroCatalogo)
                bus_catalogo.s_enlazar()
            Else
                ' An empty type clears the temporary filter without rebinding.
                bus_catalogo.a_str_filtroTemporal = ""
            End If
        ElseIf CType(Page, samm_web.FormularioASPX).popup.a_str_valorbus <> "" Then
            ' With only a_str_valorbus set, the type saved there is applied, e.g. '7' from 'x|7'.
            m_str_filtroCatalogo = CType(Page, samm_web.FormularioASPX).popup.a_str_valorbus.Split("|")(1)
            ' f_str_idNumerico keeps the filter numeric, e.g. "7" gives "7" and "x" gives "0"; an
            ' empty type lists every part.
            bus_catalogo.a_str_filtroTemporal = If(m_str_filtroCatalogo = "", "", "cat_subtipoCatalogo_id_tipoCatalogo=" & f_str_idNumerico(m_str_filtroCatalogo))
            bus_catalogo.s_enlazar()
        End If
    End Sub
    '***************************************************************
    '* Descripcion: Retornar el identificador como numero entero
    '* Parametros:  p_str_valor, valor a convertir
    '* Retorna:     Identificador numerico, o "0" si no es valido
    '***************************************************************
    '
    Private Function f_str_idNumerico(ByVal p_str_valor As String) As String
        Dim l_int_valor As Integer
        ' Integer.TryParse accepts surrounding spaces and leading zeros, so ' 007 ' gives '7'; the
        ' result is always a plain integer text.
        If Integer.TryParse(p_str_valor, l_int_valor) Then
            Return CStr(l_int_valor)
        End If
        Return "0"
    End Function
    '***************************************************************
    '* Descripcion: Convertir una lista de identificadores separados por "|" o "," en enteros separados por ","
    '* Parametros:  p_str_valor, lista de identificadores
    '* Retorna:     Lista de identificadores numericos separados por ","
    '***************************************************************
    '
    Private Function f_str_listaIds(ByVal p_str_valor As String) As String
        Dim l_lst_ids As New System.Collections.Generic.List(Of String)
        ' Empty pieces are dropped, so '3||5,' gives '3,5'; each piece is trimmed and converted
        ' with CInt, which throws on text that is not a number, so only integers reach the 'id in
        ' (...)' query.
        For Each l_str_id As String In p_str_valor.Split(New Char() {"|"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
            l_lst_ids.Add(CStr(CInt(l_str_id.Trim())))
        Next
        Return String.Join(",", l_lst_ids.ToArray())
    End Function
    '***************************************************************
    '* Descripcion: Crear una OT nueva con una o varias visitas
    '* Parametros:  Ninguno
    '* Retorna:     
    '* Modificado:  2013/12/02
    '***************************************************************
    '
    Private Sub s_crearOT()
        Dim l_obj_visita As samm_datos.cnt_visitaFija
        Dim l_obj_ot As samm_datos.doc_documento_ot
        ' The visit at a_int_idRegistro is the one the new OT is built from and the first linked
        ' to it.
        l_obj_visita = New samm_datos.cnt_visitaFija(a_int_idRegistro, web.f_int_usuarioActual)
        l_obj_ot = samm_logica.Contrato.f_OT_nuevaOT(l_obj_visita, web.f_int_usuarioActual, web.f_str_licencia, web.f_str_empresaActual("doc_estadoTipoDocumento"), web.f_str_empresaActual("doc_prioridadDocumento"), web.f_str_empresaActual("doc_documento.ot"))
        ' When no OT comes back nothing is linked or approved, and the calls below return
        ' validation messages instead.
        If l_obj_ot IsNot Nothing Then
            l_obj_visita.a_int_id_documento_ot = l_obj_ot.a_int_id
            l_obj_visita.f_strActualizar()
        End If
        If Not l_obj_ot Is Nothing Then
            Dim l_str_mensaje As String
            l_str_mensaje = samm_logica.Contrato.f_str_aprobarDocumentoOT(New samm_datos.doc_documento(l_obj_ot.a_int_id, web.f_int_usuarioActual), l_obj_ot.a_int_id_estadoTipoDocumento, web.f_int_usuarioActual, web.f_str_empresaActual)
            ' The OT is reloaded only after a successful approval, so later steps use its approved
            ' state. A failed approval is shown, and no visit is added to the unapproved OT.
            If l_str_mensaje = "" Then
                l_obj_ot = New samm_datos.doc_documento_ot(l_obj_ot.a_int_id, web.f_int_usuarioActual)
            Else
                lbl_mensaje.Text = l_str_mensaje
                Exit Sub
            End If
        End If
        If m_str_visitas <> "" Then
            ' Visits are handled in list order and the loop stops at the first one that returns a
            ' message; visits before it stay linked to the OT.
            For Each l_str_visita As String In m_str_visitas.Split(",")
                l_obj_visita = New samm_datos.cnt_visitaFija(CInt(l_str_visita), web.f_int_usuarioActual)
                lbl_mensaje.Text = f_str_agregarOTaVisita(l_obj_ot, l_obj_visita)
                If lbl_mensaje.Text <> "" Then
                    Exit For
                End If
            Next
        Else
            ' With no stored list only the loaded visit is handled.
            lbl_mensaje.Text = f_str_agregarOTaVisita(l_obj_ot, l_obj_visita)
        End If
    End Sub
    '***************************************************************
    '* Descripcion: Mostrar lsitados los reportes de una orden de trabajo
    '* Parametros:  Ninguno
    '* Retorna:     
    '* Modificado:  2015/04/30
    '***************************************************************
    '
    Public Function f_str_reportesOT(ByVal p_int_id_documento As Integer) As String
        Dim l_dtt_ordenes As DataTable
        ' Distinct technical reports from the programming rows of the OT are read, each labeled
        ' 'REP-' plus its number; rows whose id_reporteTecnico is 0 are excluded.
        l_dtt_ordenes = samm_datos.ort_programacion.f_dttort_programaciones("[id_documento.ot]=" & p_int_id_documento & " and id_reporteTecnico <> 0", "id_reporteTecnico", "distinct id_reporteTecnico,'REP-' + ort_reporteTecnico_numero as reporte", web.f_str_empresaActual)
        ' The grid is bound only for an id above 0; otherwise it keeps its earlier rows.
        If p_int_id_documento > 0 Then
            Dim l_int_idReporteTecnico As Integer
            grv_reportes.DataSource = l_dtt_ordenes
            grv_reportes.DataBind()
            For Each l_rwRow As GridViewRow In grv_reportes.Rows
                If l_rwRow.RowIndex.ToString("id_reporteTecnico") <> "" Then
                    l_int_idReporteTecnico = CType(l_rwRow.FindControl("hid_idReporte"), System.Web.UI.WebControls.HiddenField).Value
                    ' Each row links to the report form under the site root, and its print button
                    ' opens the report in a new window without posting back.
                    CType(l_rwRow.FindControl("lnk_reporte"), System.Web.UI.WebControls.HyperLink).NavigateUrl = (web.f_str_sitioWeb & "/forms/ort/ort_reporteTecnico.aspx?id=" & l_int_idReporteTecnico)
                    CType(l_rwRow.FindControl("btn_imprimirReporte"), System.Web.UI.WebControls.ImageButton).OnClientClick = "javascript: popup_ventanaNuevo('ort_reporteTecnico','imp',null,null,'&qry=r= 121|id=" & l_int_idReporteTecnico & "|acep=1');return false;"
                End If
            Next
        End If
        ' The given id comes back as text; s_enlazarControles does not use it.
        Return p_int_id_documento
    End Function
    '***************************************************************
    '* Descripcion: Agrega una OT a una visita, como tambien valida si la podemos crear
    '* Parametros:  Ninguno
    '* Retorna:     
    '* Modificado:  2014/06/23
    '***************************************************************
    '
    Private Function f_str_agregarOTaVisita(ByRef p_obj_ot As samm_datos.doc_documento_ot, ByVal p_obj_visita As samm_datos.cnt_visitaFija) As String
        ' With an OT, the visit is linked, its items are added and, without an error, the host is
        ' notified, once per visit. Without one, a visit that passes validation reports a save error; one that fails
        ' reports the missing subtype, but only when no OT is linked.
        If Not p_obj_ot Is Nothing Then
            ' The visit is linked and saved first, so s_insertarItemsOT receives it with its OT id
            ' set.
            p_obj_visita.a_int_id_documento_ot = p_obj_ot.a_int_id
            p_obj_visita.f_strActualizar(Nothing)
            s_insertarItemsOT(p_obj_visita, p_obj_ot)
            ' An error from the items stays on the label and stops the loop of visits.
            If lbl_mensaje.Text <> "" Then Return lbl_mensaje.Text
            MyBase.OnAceptar(Me, New CommandEventArgs("corrimiento", True))
        Else
            If samm_logica.Contrato.f_bol_validarCrear_OT(p_obj_visita) Then
                Return web.f_str_textoDesdeArchivoRecurso("res_mensajes", "errorGuardar")
            ElseIf Not a_bol_tieneOT Then
                Return web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "noSubtipo")
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' When ViewState has no visit list on a postback, the parameter kept in a_obj_pop is applied
    ''' again so the handlers that follow find a_int_idRegistro and m_str_visitas set.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack And m_str_visitas Is Nothing Then
            s_establecerParametro(a_obj_pop.a_str_parametro)
        End If
        ' A hidden popup drops its catalog type filter in the control, the hidden field and the
        ' page popup, so the next opening starts unfiltered.
        If IsPostBack And Not Visible Then
            m_str_filtroCatalogo = ""
            hdi_tipocatalogo.Value = ""
            If CType(Page, samm_web.FormularioASPX).popup IsNot Nothing Then
                CType(Page, samm_web.FormularioASPX).popup.a_str_valorbus = ""
            End If
        End If
        ' The filter is applied here and again in PreRender, so a type chosen during this postback
        ' also reaches the picker before rendering.
        s_filtrocatalogo()
    End Sub

    Protected Sub lnk_crearOT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnk_crearOT.Click
    End Sub
    Private Sub s_scriptPostBackCrearOT()
        ' Registers a client function named after the visit id, e.g. s_detalleVisita_42(), that
        ' posts back as if lnk_crearOT were clicked; the key includes ClientID so several
        ' instances on one page register separate blocks.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), "lnkCargScript1" + Me.ClientID, "function s_detalleVisita_" + CStr(a_int_idRegistro) + "(){" + Page.ClientScript.GetPostBackClientHyperlink(lnk_crearOT, "") + "}", True)
    End Sub
#End Region

    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
        ' The visit is soft deleted by marking it inactive, then the host receives 'eliminar' with
        ' the visit id.
        Dim l_obj_visita As New samm_datos.cnt_visitaFija(a_int_idRegistro, web.f_int_usuarioActual)
        l_obj_visita.a_bol_active = False
        l_obj_visita.f_strActivar(Nothing)
        MyBase.OnAceptar(Me, New System.Web.UI.WebControls.CommandEventArgs("eliminar", Me.a_int_idRegistro))
    End Sub

    Protected Sub Page_PreRender(sender As Object, e As System.EventArgs) Handles Me.PreRender
        ' Runs after the click handlers, so the filter reflects any change they made to the picker
        ' state.
        s_filtrocatalogo()
    End Sub

End Class
