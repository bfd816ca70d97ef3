' Lets a user review the equipment of an affiliation, enter hour-meter readings and averages in a
' grid, choose templates (temparios) per equipment, and then generate the contract visits.
' s_enlazar decides whether the grid is loaded. s_cargarEquipos builds a DataTable from equipment,
' catalogue and template data and binds it. s_guardar writes readings back row by row, and
' s_generarVisitas passes the grid values and f_dtt_tempariosXEquipo's template table to
' Contrato.f_str_generarVisitas. Template choices made in a popup come back through
' s_guardarChecks, which Page_Load wires on every request, and are kept in the ViewState string
' m_str_equiposYTemparios so each reload of the grid reapplies them.
Imports capadatos.samm_datos
Imports samm_logica
Imports System.Web.UI.WebControls.Button
Imports samm_web
Imports samm_controles
Imports AjaxControlToolkit
Imports samm_catalogos
Imports System.Web
Imports System.Web.UI.WebControls

''' <summary>
''' Componente para el ingreso rápido de horómetros e información de equipos para el contrato
''' </summary>
Partial Class controles_cnt_inc_informacionEquipos
    Inherits Componente

    '********************************************** 
    'Propiedades del control
    '**********************************************
    Private Property m_str_equiposYTemparios() As String
        Set(value As String)
            ViewState("m_str_equiposYTemparios") = value
        End Set
        Get
            Return CType(ViewState("m_str_equiposYTemparios"), String)
        End Get
    End Property
    ''' <summary>
    ''' Contract-visit id stored in ViewState by s_cargarEquipos from a_int_idRegistro. It reads 0
    ''' until then, because CType of a missing entry to Integer yields 0. Lnk_grilla_Click sends it
    ''' to the popup, and f_dtt_tempariosXEquipo uses it to look up the visit date.
    ''' </summary>
    Private Property m_int_id_contratoVisita() As Integer
        Set(value As Integer)
            ViewState("m_int_id_contratoVisita") = value
        End Set
        Get
            Return CType(ViewState("m_int_id_contratoVisita"), Integer)
        End Get
    End Property

    ''' <summary>
    ''' Procedimiento para enlazar la información en el control
    ''' </summary>
    ''' <param name="p_id">id del registro a mostrar</param>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        ' The base binding runs before anything here reads a_int_idRegistro.
        MyBase.s_enlazar(p_id)
        ' The validation summary header joins the required-field and invalid-range messages.
        vds_infoEquipos.HeaderText = Resources.res_mensajes.camposObligatorios + " - " + Resources.res_mensajes.rangoInvalido

        ' Each rebind clears the row selection, so the delete button is disabled to match and
        ' earlier messages are wiped.
        bti_eliminar.Enabled = False
        grd_equipos.SelectedIndex = -1
        lbl_mensaje.Text = ""

        Dim l_afi As New afiliacion(a_int_idRegistro)

        ' Only an affiliation with at least one equipment gets the grid loaded and the action
        ' buttons enabled. Otherwise the grid is emptied, and generating, refreshing and saving
        ' are switched off.
        If l_afi.f_int_numequipos > 0 Then
            bti_generar.Enabled = True
            bti_guardargrilla.Enabled = True
            bti_actualizar.Enabled = True

            s_cargarEquipos()
        Else
            grd_equipos.DataSource = Nothing
            grd_equipos.DataBind()
            bti_generar.Enabled = False
            bti_actualizar.Enabled = False
            bti_guardargrilla.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Despliega la información de equipos para que se puedan llenar las lecturas necesarias
    ''' </summary>
    Private Sub s_cargarEquipos()
        Dim l_dtt_info As DataTable
        ' Visit detail for the same id; its a_int_frecuencia later decides whether the average
        ' validators stay active.
        Dim l_obj_detalleVisita As New cnt_contratoDetalleVisita(a_int_idRegistro, web.f_int_usuarioActual())
        Dim l_cat_catalogo_equipo As capadatos.samm_datos.cat_catalogo_equipo

        ' Remembered for later postbacks, where the popup and f_dtt_tempariosXEquipo need it.
        m_int_id_contratoVisita = a_int_idRegistro

        ' The affiliation's equipment ids are joined into an "id in (...)" filter, e.g. ids 5 and
        ' 8 give "id in (5,8)". The columns are aliased to the names the grid binds to.
        l_dtt_info = equ_equipo.f_dttequ_equipos("id in (" + String.Join(",", New afiliacion(a_int_idRegistro).f_strV_getEquipos) + ")", "", "id as id_equipo,equipo,ultimaLectura_fh as fecha,horometroActual as horometro,promedioHoras as promedio,[id_catalogo.equipo] as id_catalogo", web.f_str_empresaActual("cnt_contratoequipo"))

        ' Computed columns: whether the catalogue handles an hour meter, the two suggested
        ' averages, the template count, and the "equipmentId|templateIds" string for the row.
        l_dtt_info.Columns.Add(New DataColumn("manejaHorometro", GetType(Boolean)))
        l_dtt_info.Columns.Add(New DataColumn("promedioVida", GetType(Double)))
        l_dtt_info.Columns.Add(New DataColumn("promedioUltima", GetType(Double)))
        l_dtt_info.Columns.Add(New DataColumn("temparios", GetType(Integer)))
        l_dtt_info.Columns.Add(New DataColumn("id_temparios", GetType(String)))

        Dim l_int_usuarioActual As Integer = web.f_int_usuarioActual
        Dim l_str_empresa As String = web.f_str_empresaActual("equ_equipo")

        For Each l_dri_temp As DataRow In l_dtt_info.Rows
            ' Each row's equipment catalogue entry decides whether hour-meter averages are
            ' computed.
            l_cat_catalogo_equipo = New capadatos.samm_datos.cat_catalogo_equipo(CType(l_dri_temp("id_catalogo"), Integer), l_int_usuarioActual)
            l_dri_temp("manejaHorometro") = l_cat_catalogo_equipo.a_bol_manejaHorometro
            If l_cat_catalogo_equipo.a_bol_manejaHorometro Then

                ' Averages are rounded to the configured number of decimals by formatting and
                ' converting back, e.g. with 2 decimals 12.3456 becomes 12.35.
                Dim v_int_numdec As Integer = CInt(Aplicacion.f_str_parametroGeneral(enu_config.NumeroCifrasDecimales.ToString, "general", web.f_str_empresaActual("gen_config")))
                Dim v_dbl_promedio As Double

                v_dbl_promedio = Equipo.f_dbl_promedioUltimaTraza(CInt(l_dri_temp("id_equipo")), l_str_empresa)
                l_dri_temp("promedioUltima") = CDbl(FormatNumber(v_dbl_promedio, v_int_numdec))

                v_dbl_promedio = Equipo.f_dbl_promedioVida(CInt(l_dri_temp("id_equipo")), l_str_empresa)
                l_dri_temp("promedioVida") = CDbl(FormatNumber(v_dbl_promedio, v_int_numdec))

            Else
                ' Equipment without an hour meter shows no stored average.
                l_dri_temp("promedio") = DBNull.Value
            End If

            ' When the affiliation carries a template id, it is merged into the ViewState string
            ' for this equipment, replacing whatever selection was stored for it.
            Dim l_afi As New afiliacion(a_int_idRegistro)

            If l_afi.a_int_idTempario > 0 Then
                s_editarEquiposYTemparios(l_dri_temp("id_equipo") & "|" & l_afi.a_int_idTempario.ToString)
            End If

            ' Applies the stored selection for this equipment. With "5|3,7" the row gets
            ' id_temparios "5|3,7" and temparios 2, the count of comma-separated parts, while "8|"
            ' gives "8|" and 0.
            If m_str_equiposYTemparios IsNot Nothing AndAlso m_str_equiposYTemparios <> "" Then
                For Each l_str_equipo As String In m_str_equiposYTemparios.Split("-"c)
                    If l_str_equipo.Contains("|") Then
                        If l_dri_temp("id_equipo") = l_str_equipo.Split("|"c)(0) Then
                            If l_str_equipo.Split("|"c)(1) <> "" Then
                                l_dri_temp("id_temparios") = l_dri_temp("id_equipo") & "|" & l_str_equipo.Split("|"c)(1)
                                l_dri_temp("temparios") = l_dri_temp("id_temparios").ToString.Split(","c).Length
                            Else
                                l_dri_temp("id_temparios") = l_dri_temp("id_equipo") & "|"
                                l_dri_temp("temparios") = 0
                            End If
                        End If
                    End If
                Next
            End If

            ' Guarded by f_bol_esDBNULL on the cell's type, this branch fills the catalogue
            ' defaults: active templates linked to the equipment's catalogue and flagged for
            ' projection. The count goes to temparios, and the ids follow "id_equipo|" as
            ' f_str_campoToComas joins them with commas, or the string is just "id_equipo|" when
            ' there are none.
            If Miscelanea.f_bol_esDBNULL(l_dri_temp("id_temparios").GetType()) Then
                Dim l_dtt_temparios As DataTable
                Dim l_equ_equipo = New capadatos.samm_datos.equ_equipo(CInt(l_dri_temp("id_equipo")), l_int_usuarioActual)

                l_dtt_temparios = cat_catalogo_tempario.f_dttcat_catalogo_temparios("active = 1 and id in (select distinct [id_catalogo.tempario] as id from view_cat_catalogo_equipo_catalogo_tempario  where active=1 and[cat_catalogo.tempario_proyectar]=1 and [id_catalogo.equipo]= " & l_equ_equipo.a_int_id_catalogo_equipo & ")", "id", "", l_str_empresa)
                l_dri_temp("temparios") = l_dtt_temparios.Rows.Count
                If l_dtt_temparios.Rows.Count > 0 Then
                    l_dri_temp("id_temparios") = l_dri_temp("id_equipo") & "|" & Miscelanea.f_str_campoToComas(l_dtt_temparios, "id", ",")
                Else
                    l_dri_temp("id_temparios") = l_dri_temp("id_equipo") & "|"
                End If
            End If
        Next

        ' Binding comes before the row loop because FindControl only finds the template controls
        ' once DataBind has created the GridView rows.
        grd_equipos.DataSource = l_dtt_info
        grd_equipos.DataBind()

        Dim l_exf_filtroBox As FilteredTextBoxExtender

        For Each l_row As GridViewRow In grd_equipos.Rows
            Dim l_txt_promedio As TextBox
            Dim l_lbl_texto As Label
            Dim l_rfv_validator As RequiredFieldValidator
            Dim l_rng_validator As RangeValidator

            l_txt_promedio = DirectCast(l_row.FindControl("txt_promedio"), TextBox)

            l_exf_filtroBox = DirectCast(l_row.FindControl("ftb_promedio"), FilteredTextBoxExtender)
            l_rfv_validator = DirectCast(l_row.FindControl("rfv_promedio"), RequiredFieldValidator)
            l_rng_validator = DirectCast(l_row.FindControl("rng"), RangeValidator)

            ' The numeric boxes accept the current culture's decimal separator as an extra
            ' character. When that separator is a comma, the pulsaNumero script is hooked to
            ' keypress.
            l_exf_filtroBox.ValidChars = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator

            If l_exf_filtroBox.ValidChars = "," Then
                DirectCast(l_row.FindControl("txt_promedio"), TextBox).Attributes("onkeypress") = "javascript:pulsaNumero(event,this.id);"
            End If

            ' When a visit frequency is set, an average is neither required nor range-checked.
            If l_obj_detalleVisita.a_int_frecuencia > 0 Then
                l_rng_validator.Enabled = False
                l_rfv_validator.Enabled = False
            End If

            l_lbl_texto = DirectCast(l_row.FindControl("lbl_vida"), Label)
            ' Clicking any of these labels calls establecerPromedio with the average box's client
            ' id and the label's text, embedded in the script as it was at bind time.
            l_lbl_texto.Attributes("onclick") = "javascript:establecerPromedio('" & l_txt_promedio.ClientID & "','" & l_lbl_texto.Text & "')"

            l_lbl_texto = DirectCast(l_row.FindControl("lbl_ultima"), Label)
            l_lbl_texto.Attributes("onclick") = "javascript:establecerPromedio('" & l_txt_promedio.ClientID & "','" & l_lbl_texto.Text & "')"

            l_lbl_texto = DirectCast(l_row.FindControl("lbl_equipo"), Label)
            l_lbl_texto.Attributes("onclick") = "javascript:establecerPromedio('" & l_txt_promedio.ClientID & "','" & l_lbl_texto.Text & "')"

            l_exf_filtroBox = DirectCast(l_row.FindControl("ftb_horometro"), FilteredTextBoxExtender)

            l_exf_filtroBox.ValidChars = Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator

            If l_exf_filtroBox.ValidChars = "," Then
                DirectCast(l_row.FindControl("txt_horometro"), TextBox).Attributes("onkeypress") = "javascript:pulsaNumero(event,this.id);"
            End If
        Next

        ' An equipment without templates holds "id|", with nothing after the bar.
        l_dtt_info.DefaultView.RowFilter = "temparios=0 and id_temparios like '%|'"
        ' Any such row blocks generation and shows the missing-template message. Refreshing or
        ' changing templates rebinds and evaluates this again.
        If l_dtt_info.DefaultView.ToTable.Rows.Count > 0 Then
            lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "equiposContratoSinTempario")
            bti_generar.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Evento que controla el guardar desde la grilla
    ''' </summary>
    Protected Sub bti_guardargrilla_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_guardargrilla.Click
        s_guardar()
    End Sub

    ''' <summary>
    ''' Procedimiento que guarda la información suministrada desde la grilla
    ''' </summary>
    Private Sub s_guardar()
        Dim l_dbl_horometro As Double
        Dim l_equ_equipo As equ_equipo
        Dim l_fec_control As fechaAvanzada
        Dim l_int_usuarioActual As Integer = web.f_int_usuarioActual

        Dim l_str_temporario As String = ""
        ' Messages build up across rows with <br/> separators, and bti_generar_Click treats an
        ' empty label after this method as success, so it is cleared first.
        lbl_mensaje.Text = ""
        'Si hay algún equipo que tiene un periodo asociado y no se le ha suministrado un dato, no se debe hacer cambios con esa información

        For Each l_row As GridViewRow In grd_equipos.Rows
            ' The equipment is reloaded by the id in lbl_id_equipo rather than taken from the
            ' bound table.
            l_equ_equipo = New equ_equipo(CInt(DirectCast(l_row.FindControl("lbl_id_equipo"), Label).Text), web.f_int_usuarioActual)

            ' Equipment whose catalogue has no hour meter is skipped, so nothing is saved for it.
            If Equipo.f_bol_manejaHorometro(l_equ_equipo.a_int_id_catalogo_equipo) Then

                l_fec_control = DirectCast(l_row.FindControl("fec"), fechaAvanzada)

                ' A hidden reading box counts as 0. The visible box text is converted to Double
                ' implicitly, so text that cannot convert throws instead of producing a message.
                l_dbl_horometro = IIf(DirectCast(l_row.FindControl("txt_horometro"), TextBox).Visible, DirectCast(l_row.FindControl("txt_horometro"), TextBox).Text, 0)

                ' An empty result means the reading is accepted for that date. Otherwise the
                ' result is a resource key that is turned into text below.
                l_str_temporario = Equipo.f_str_horometroValido(l_dbl_horometro, l_equ_equipo.a_int_id, l_fec_control.FechaSeleccionada)

                If l_str_temporario = "" Then
                    l_equ_equipo.a_dbl_horometroActual = l_dbl_horometro
                    ' The reading date changes only when the date control is shown; otherwise the
                    ' movement below carries the existing ultimaLectura_fh.
                    If l_fec_control.Visible Then
                        l_equ_equipo.a_dat_ultimaLectura_fh = l_fec_control.FechaSeleccionada
                    End If
                    l_equ_equipo.a_dbl_promedioHoras = IIf(DirectCast(l_row.FindControl("txt_promedio"), TextBox).Visible, DirectCast(l_row.FindControl("txt_promedio"), TextBox).Text, 0)

                    ' A traceability movement mirrors the updated equipment values.
                    ' f_str_regMovimiento receives both and returns an empty string on success, or
                    ' a message that is appended.
                    Dim l_equ_movimiento As New capadatos.samm_datos.equ_trazabilidad(web.f_int_usuarioActual)

                    l_equ_movimiento.a_bol_esSoporte = False
                    l_equ_movimiento.a_dbl_horometro = l_equ_equipo.a_dbl_horometroActual
                    l_equ_movimiento.a_int_id_equipo = l_equ_equipo.a_int_id
                    l_equ_movimiento.a_int_id_sucursal = l_equ_equipo.a_int_id_sucursal
                    l_equ_movimiento.a_int_id_tercero = l_equ_equipo.a_int_id_tercero
                    l_equ_movimiento.a_dat_fecha_ff = l_equ_equipo.a_dat_ultimaLectura_fh

                    l_str_temporario = Equipo.f_str_regMovimiento(l_equ_movimiento, l_equ_equipo, web.f_str_licencia(True), web.f_str_empresaActual("equ_equipo"))
                    If l_str_temporario <> "" Then
                        lbl_mensaje.Text += "<br/>" & l_str_temporario
                    End If
                Else
                    lbl_mensaje.Text &= " <br/>" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", l_str_temporario) & " para el equipo: " & l_equ_equipo.a_str_equipo
                End If

            End If
        Next
    End Sub

    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
        ' DeleteRow raises RowDeleting, where the equipment is removed from the affiliation and
        ' the control is rebound.
        grd_equipos.DeleteRow(grd_equipos.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Controla el llamado del popup para la selección de temparios
    ''' </summary>
    Protected Sub Lnk_grilla_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_lbn_sender As LinkButton = DirectCast(sender, LinkButton)
        ' The popup parameter is the link's CommandArgument, or "-1" when empty, followed by a bar
        ' and the visit id, e.g. "5|3,7" with visit 12 gives "5|3,7|12".
        Dim l_str_cad As String = l_lbn_sender.CommandArgument
        Dim l_pag_pagina As FormularioASPX = CType(Page, FormularioASPX)

        If l_str_cad = "" Then
            l_str_cad = "-1"
        End If

        ' The popup is shown by setting properties on the page's shared popup; its aceptar event
        ' is handled by s_guardarChecks.
        l_pag_pagina.popup.a_str_control = "cnt/pop_temparios.ascx"
        l_pag_pagina.popup.a_str_titulo = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cat", "temparios")
        l_pag_pagina.popup.a_str_parametro = l_str_cad & "|" & m_int_id_contratoVisita
        l_pag_pagina.popup.a_bol_visible = True
    End Sub

    Private Sub s_guardarChecks(ByVal sender As Object, ByVal e As EventArgs)
        ' The popup's event arguments are cast to CommandEventArgs. An argument containing a bar
        ' is merged into the ViewState string, and the control is then rebound so the new template
        ' count and the missing-template check show.
        Dim l_str_id As String = CType(e, CommandEventArgs).CommandArgument

        If l_str_id.Contains("|") Then
            s_editarEquiposYTemparios(l_str_id)
        End If

        s_enlazar(a_int_idRegistro)

    End Sub

    ''' <summary>
    ''' Evento que controla el llamado de tipo 'atras'
    ''' </summary>
    Protected Sub bti_atras_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_atras.Click
        ' Passes the record id to the host through the atras event.
        RaiseEvent atras(Me, New CommandEventArgs("atras", a_int_idRegistro))
    End Sub

    Protected Sub bti_actualizar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_actualizar.Click
        ' Rebinds from the database and reapplies the stored template choices.
        s_cargarEquipos()
    End Sub

    ''' <summary>
    ''' Evento que controla el evento de guardado de registros
    ''' </summary>
    Protected Sub bti_generar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_generar.Click
        s_guardar()
        ' Visits are generated only when saving left no message for any row.
        If lbl_mensaje.Text = "" Then
            s_generarVisitas()
        End If
    End Sub

    Public Event atras As EventHandler

    ''' <summary>
    ''' Procedimiento de generación de visitas para que pueda ser llmado en conjunto con la programación
    ''' </summary>
    Private Sub s_generarVisitas()
        Dim l_obj_detalleVisita As cnt_contratoDetalleVisita
        Dim l_dtt_info As DataTable
        Dim l_dri_row As DataRow
        Dim l_obj_contrato As New Contrato

        Dim l_afi_afiliacion As New afiliacion(a_int_idRegistro)
        Dim l_str_msg As String = ""

        ' Builds a two-column table of average and id per equipment straight from the grid; the
        ' average is 0 when its box is hidden.
        l_obj_detalleVisita = New cnt_contratoDetalleVisita(a_int_idRegistro, web.f_int_usuarioActual())
        l_dtt_info = New DataTable
        l_dtt_info.Columns.Add("promedio", GetType(Double))
        l_dtt_info.Columns.Add("id_equipo", GetType(Integer))

        For Each l_gvr_row As GridViewRow In grd_equipos.Rows
            l_dri_row = l_dtt_info.NewRow()

            l_dri_row("promedio") = IIf(DirectCast(l_gvr_row.FindControl("txt_promedio"), TextBox).Visible, DirectCast(l_gvr_row.FindControl("txt_promedio"), TextBox).Text, 0)
            l_dri_row("id_equipo") = DirectCast(l_gvr_row.FindControl("lbl_id_equipo"), Label).Text

            l_dtt_info.Rows.Add(l_dri_row)
        Next

        'Generación de visitas para el contrato
        l_str_msg = l_obj_contrato.f_str_generarVisitas(l_obj_detalleVisita, l_afi_afiliacion.a_int_idTempario, l_dtt_info, f_dtt_tempariosXEquipo(), True, -1, Date.MinValue, web.f_str_empresaActual("cat_catalogo.tempario"), web.f_str_empresaActual("cnt_contrato"), web.f_str_licencia(True), False, web.f_int_usuarioActual, 0, False)

        ' An empty message means the visits were generated. Both buttons are then locked, the
        ' affiliation is finished and window.close() is registered for the client. A non-empty
        ' message is a key in res_etiquetas_ort, and generation stays disabled in both cases.
        If l_str_msg = "" Then
            bti_generar.Enabled = False
            bti_atras.Enabled = False

            l_afi_afiliacion.s_terminar()

            System.Web.UI.ScriptManager.RegisterClientScriptBlock(Page, Me.GetType(), "cerrarAfiliacion", "window.close();", True)

            lbl_mensaje.Text = Resources.res_mensajes.actualizacionSatisfactoria
        Else
            lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", l_str_msg)
            bti_generar.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Función encargada de retornar la tabla de rangos de temparios para todos los equipos asociados al contrato
    ''' </summary>
    Private Function f_dtt_tempariosXEquipo() As DataTable
        ' Returns one row per selected template per equipment, holding its periods, its cycle and
        ' adjustment flags, and the base date ultimo.
        Dim l_dtt_temporario As New DataTable
        Dim l_dri_fila As DataRow
        Dim l_lnk_id As LinkButton
        Dim l_str_temparios As String = ""
        Dim l_dat_ultimo As Date
        Dim l_dtt_contrato As DataTable
        Dim l_int_id_equipo As Integer

        Dim l_dat_puestaMarcha As Date
        Dim l_dat_trabajoEfectuado As Date

        l_dtt_temporario.Columns.Add("id")
        l_dtt_temporario.Columns.Add("id_equipo")
        l_dtt_temporario.Columns.Add("periodoDias", GetType(Integer))
        l_dtt_temporario.Columns.Add("periodoHoras", GetType(Double))
        l_dtt_temporario.Columns.Add("esCiclico")
        l_dtt_temporario.Columns.Add("modoAjuste")
        l_dtt_temporario.Columns.Add("incluirMenores")
        l_dtt_temporario.Columns.Add("ultimo")

        ' Each link argument has the form "equipmentId|entries", where each entry is a template id
        ' optionally followed by "#date". For example "5|3,7#d" yields rows for templates 3 and 7,
        ' and the second gets ultimo d.
        For Each l_gvr_row As GridViewRow In grd_equipos.Rows
            l_lnk_id = DirectCast(l_gvr_row.FindControl("lnk_temparios"), LinkButton)
            l_str_temparios = l_lnk_id.CommandArgument

            'Validación que hace para tomar la fecha de creación del contrato en la verificación de lectura de horómetro

            If l_str_temparios.Contains("|") Then
                For Each l_str_temparioDetalle As String In l_str_temparios.Split("|"c)(1).Split(","c)
                    If l_str_temparioDetalle <> "" Then
                        l_dri_fila = l_dtt_temporario.NewRow()
                        l_dri_fila("id_equipo") = CInt(l_str_temparios.Split("|"c)(0))
                        Dim l_cat_catalogo_tempario As New cat_catalogo_tempario(CInt(l_str_temparioDetalle.Split("#"c)(0)), web.f_int_usuarioActual)

                        l_dri_fila("id") = l_cat_catalogo_tempario.a_int_id
                        l_dri_fila("periodoDias") = l_cat_catalogo_tempario.a_int_periodoDias
                        l_dri_fila("periodoHoras") = l_cat_catalogo_tempario.a_int_periodoHoras
                        l_dri_fila("esCiclico") = l_cat_catalogo_tempario.a_bol_esCiclico
                        l_dri_fila("modoAjuste") = l_cat_catalogo_tempario.a_int_modoAjuste
                        l_dri_fila("incluirMenores") = l_cat_catalogo_tempario.a_bol_incluirMenores

                        If l_str_temparioDetalle.Contains("#") Then
                            l_dri_fila("ultimo") = CDate(l_str_temparioDetalle.Split("#"c)(1))
                        Else
                            ' Without an explicit date, the base comes from the contract visit's
                            ' fecha_ff. l_dat_ultimo and l_int_id_equipo are declared outside the
                            ' loops, so they keep earlier values when this query returns no row.
                            l_dtt_contrato = cnt_contratoDetalleVisita.f_dttcnt_contratoDetalleVisitas("active = 1 and id = " & m_int_id_contratoVisita & " ", "", "id,fecha_ff,id_contrato", web.f_str_empresaActual)
                            If l_dtt_contrato.Rows.Count > 0 Then
                                For Each l_dri_fecha As DataRow In l_dtt_contrato.Rows
                                    l_dat_ultimo = CDate(l_dri_fecha("fecha_ff"))
                                    l_int_id_equipo = CInt(l_dri_fila("id_equipo"))
                                Next
                            End If

                            'Traer el último trabajo efectuado sobre el equipo y si no se ha creado, traer la fecha en la que quedó puesto en marcha. 

                            If l_dat_ultimo = #1/1/1900# Then
                                'Traer la fecha del último documento de trabajo generado en el equipo asociado al tempario
                                Dim l_dtt_fechas As DataTable = doc_documento_ot.f_dttdoc_documento_otes("active = 1 and id_equipo = " & l_int_id_equipo & " and id in( select id_documento from [view_doc_documento_catalogo_tempario] )", "doc_Documento_ot_fechaCierre_ff desc", "Top 1 doc_Documento_ot_fechaCierre_ff ", web.f_str_empresaActual)
                                Dim l_dtt_puestaMarcha As DataTable = equ_equipo.f_dttequ_equipos("active = 1 and id = " & l_dri_fila("id_equipo") & " and fechaPuestaMarcha_fh is not null ", "", "id,fechaPuestaMarcha_fh", web.f_str_empresaActual)

                                ' When the visit date equals the fixed date literal, the latest
                                ' closed work order on the equipment is preferred and its start-up
                                ' date is the fallback. With neither, ultimo is left unset.
                                If l_dtt_fechas.Rows.Count > 0 Then

                                    For Each l_dri_fechaCierre As DataRow In l_dtt_fechas.Rows
                                        l_dat_trabajoEfectuado = CDate(l_dri_fechaCierre("doc_Documento_ot_fechaCierre_ff"))
                                    Next

                                    ' A close date equal to the same literal falls back to the
                                    ' start-up date read from the equipment.
                                    If l_dat_trabajoEfectuado <> #1/1/1900# Then
                                        l_dri_fila("ultimo") = l_dat_trabajoEfectuado
                                    Else
                                        For Each l_dri_puestaenmarcha As DataRow In l_dtt_puestaMarcha.Rows
                                            l_dat_puestaMarcha = CDate(l_dri_puestaenmarcha("fechaPuestaMarcha_fh"))
                                        Next
                                        l_dri_fila("ultimo") = l_dat_puestaMarcha
                                    End If
                                ElseIf l_dtt_puestaMarcha.Rows.Count > 0 Then

                                    For Each l_dri_puestaenmarcha As DataRow In l_dtt_puestaMarcha.Rows
                                        l_dat_puestaMarcha = CDate(l_dri_puestaenmarcha("fechaPuestaMarcha_fh"))
                                    Next

                                    l_dri_fila("ultimo") = l_dat_puestaMarcha
                                End If

                            Else
                                Dim l_dtt_fechas As DataTable = doc_documento_ot.f_dttdoc_documento_otes("active = 1 and id_equipo = " & l_dri_fila("id_equipo") & " and id in( select id_documento from [view_doc_documento_catalogo_tempario] )", "doc_Documento_ot_fechaCierre_ff desc", "Top 1 doc_Documento_ot_fechaCierre_ff ", web.f_str_empresaActual)
                                If l_dtt_fechas.Rows.Count > 0 Then
                                    ' The base is the last closed work order if the contract date
                                    ' falls within one period after it; otherwise it is the
                                    ' contract date moved back one period. With a 30-day period
                                    ' and a close on day 0, a contract date on day 20 gives day 0,
                                    ' and day 45 gives day 15, as does having no work order.
                                    If CDate(l_dtt_fechas.Rows(0)("doc_Documento_ot_fechaCierre_ff")).AddDays(l_dri_fila("periodoDias")) > l_dat_ultimo Then
                                        l_dri_fila("ultimo") = l_dtt_fechas.Rows(0)("doc_Documento_ot_fechaCierre_ff")
                                    Else
                                        l_dri_fila("ultimo") = l_dat_ultimo.AddDays(-l_dri_fila("periodoDias"))
                                    End If
                                Else
                                    l_dri_fila("ultimo") = l_dat_ultimo.AddDays(-l_dri_fila("periodoDias"))
                                End If
                            End If
                        End If

                        l_dtt_temporario.Rows.Add(l_dri_fila)
                    End If
                Next
            End If
        Next

        ' Rows are returned longest hour period first, then longest day period.
        Return New DataView(l_dtt_temporario, "", "periodoHoras DESC,periododias DESC", DataViewRowState.CurrentRows).ToTable
    End Function

    ''' <summary>
    ''' Protección de eliminado
    ''' </summary> 
    Protected Sub grd_equipos_RowDeleting(ByVal sender As Object, ByVal e As GridViewDeleteEventArgs) Handles grd_equipos.RowDeleting
        Dim l_afi_afiliacion As New afiliacion(a_int_idRegistro)

        ' The removal is written to the affiliation, and the control is rebound so the grid, the
        ' buttons and the template check reflect it.
        l_afi_afiliacion.s_quitarEquipo(CInt(DirectCast(grd_equipos.Rows(e.RowIndex).FindControl("lbl_id_equipo"), Label).Text))

        s_enlazar(a_int_idRegistro)
    End Sub

    ''' <summary>
    ''' Evento de selección de rows en el proceso
    ''' </summary>
    Protected Sub grd_equipos_SelectedIndexChanging(ByVal sender As Object, ByVal e As GridViewSelectEventArgs) Handles grd_equipos.SelectedIndexChanging
        ' Delete is enabled only while a valid row is being selected.
        bti_eliminar.Enabled = e.NewSelectedIndex >= 0
    End Sub

    ''' <summary>
    ''' Realiza la edición de los temparios asociados a cada uno de los equipos con el phantom de filtros que tienen que controlarse en sesión
    ''' </summary>
    ''' <param name="p_str"></param>
    Private Sub s_editarEquiposYTemparios(ByVal p_str As String)
        ' Replaces or adds the entry for p_str's equipment id and keeps the other entries in
        ' order. Starting from nothing, "5|3" stores "5|3"; then "8|" gives "5|3-8|"; then "5|4,9"
        ' gives "5|4,9-8|". Each entry is built with a leading "-", and Substring(1) drops the
        ' first one.
        Dim l_str_filtro As String = ""

        If m_str_equiposYTemparios Is Nothing Then
            l_str_filtro = "-" & p_str
        Else
            Dim l_bol_existe As Boolean = False

            For Each l_str_equipo As String In m_str_equiposYTemparios.Split("-"c)
                If l_str_equipo.Split("|"c)(0) = p_str.Split("|"c)(0) Then
                    l_str_filtro += "-" & p_str
                    l_bol_existe = True
                Else
                    l_str_filtro += "-" & l_str_equipo
                End If
            Next

            If l_bol_existe = False Then
                l_str_filtro += "-" & p_str
            End If
        End If

        m_str_equiposYTemparios = l_str_filtro.Substring(1)

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim l_pag_pagina As FormularioASPX = CType(Page, FormularioASPX)
        ' The handler is attached on every load because AddHandler wiring does not survive
        ' postbacks, and it must be in place before the popup raises aceptar later in the request.
        AddHandler l_pag_pagina.popup.aceptar, AddressOf s_guardarChecks
    End Sub
End Class
