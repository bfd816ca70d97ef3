' Creates a fixed visit for one piece of equipment on a contract. The parameter gives the contract
' id, which limits the equipment search to that contract's equipment. Picking equipment decides
' whether the user may plan by hour-meter reading or only by date, and narrows the task-template
' search to the equipment's catalogue. Saving derives the missing value from the
' contract-equipment average and the last reading date, inserts the visit and raises the accept
' event.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports capadatos.samm_datos
Imports samm_logica
Imports samm_web

Partial Class controles_cnt_pop_crearVisita
    Inherits Componente
    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        MyBase.s_establecerParametro(p_str)
        ' CInt fails on a parameter that is not a number, so the caller must pass only the
        ' contract id.
        a_int_idRegistro = CInt(p_str)

        Label4.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "mostrarTemparios")

        bus_equipo.a_str_filtroTemporal = "id in (select id_equipo from cnt_contratoEquipo where active=1 and id_contrato=" & a_int_idRegistro & ")"
        bus_equipo.s_enlazar()
        bus_tempario.s_enlazar()

        lbl_ajustarManuales.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarManuales")
        rbl_ajustarManuales.Items(0).Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarPorHorometro")
        rbl_ajustarManuales.Items(1).Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarPorFecha")
        ' All planning-choice controls start hidden, with their required validator off, until
        ' equipment is chosen.
        lbl_ajustarManuales.Attributes("style") = "display:none"
        rbl_ajustarManuales.Attributes("style") = "display:none"
        tblhorometro.Attributes("style") = "display:none"
        tblFecha.Attributes("style") = "display:none"

        rfv_ajustarManuales.Enabled = False
        ' Saving is enabled only when the current role may create fixed visits.
        bti_guardar.Enabled = Contrato.f_bol_permisoCronograma(CInt(web.f_str_rolActual), "cnt_visitafija", "crear")
    End Sub

    Protected Sub bus_equipo_seleccionar(ByVal sender As Object, ByVal e As System.EventArgs) Handles bus_equipo.seleccionar
        s_evaluarAjusteManual(bus_equipo.ValorSeleccionado)
    End Sub

    Private Sub s_filtrarTemparios(ByVal p_int_idEquipo As Integer)
        If Not chb_mostrarTodo.Checked Then
            Dim l_equ As New equ_equipo(p_int_idEquipo, -1)
            bus_tempario.a_str_filtroTemporal = "id in (select [id_catalogo.tempario] from [cat_catalogo.equipo_catalogo.tempario] where active=1 and [id_catalogo.equipo]=" & l_equ.a_int_id_catalogo_equipo & ")"
            bus_tempario.a_bln_obligatorio = True
            bus_tempario.s_enlazar()
        End If
    End Sub

    Private Sub s_evaluarAjusteManual(ByVal p_int_idEquipo As Integer)
        ' Both records are built before the -1 check, and -1 means no equipment is selected, in
        ' which case nothing on the form changes.
        Dim l_equ As New equ_equipo(p_int_idEquipo, -1)
        Dim l_catequ As New cat_catalogo_equipo(l_equ.a_int_id_catalogo_equipo, -1)
        If p_int_idEquipo <> -1 Then
            ' Equipment that tracks an hour meter gets a choice between hour-meter and date
            ' planning, with both input tables hidden and neither option selected until the user
            ' picks one.
            If l_catequ.a_bol_manejaHorometro Then
                tblhorometro.Attributes("style") = "display:none"
                tblFecha.Attributes("style") = "display:none"

                rbl_ajustarManuales.Items(0).Selected = False
                rbl_ajustarManuales.Items(1).Selected = False

                lbl_ajustarManuales.Attributes("style") = "display:"
                rbl_ajustarManuales.Attributes("style") = "display:"
                ' One of the two options must be chosen.
                rfv_ajustarManuales.Enabled = True
                ' Client script shows the hour-meter table when the first option is checked and
                ' the date table when the second is, and each script is appended to whatever is
                ' already there.
                rbl_ajustarManuales.Attributes("onclick") &= "javascript:validar_proyeccion(document.getElementById('" & rbl_ajustarManuales.ClientID & "_0').checked,document.getElementById('" & tblhorometro.ClientID & "'));"
                rbl_ajustarManuales.Attributes("onclick") &= "validar_proyeccion(document.getElementById('" & rbl_ajustarManuales.ClientID & "_1').checked,document.getElementById('" & tblFecha.ClientID & "'));"
                ' The date validator is enabled on the client only when date planning is checked.
                bti_guardar.Attributes("onclick") &= "ValidatorEnable(document.getElementById('" & fec_fecha.ClientID & "_rfv_fecha'),document.getElementById('" & rbl_ajustarManuales.ClientID & "_1').checked);"
            Else
                ' Without an hour meter only date planning exists, so the date table is shown and
                ' its validator is always on.
                lbl_ajustarManuales.Attributes("style") = "display:none"
                rbl_ajustarManuales.Attributes("style") = "display:none"
                tblhorometro.Attributes("style") = "display:none"
                tblFecha.Attributes("style") = "display:"

                rfv_ajustarManuales.Enabled = False
                bti_guardar.Attributes("onclick") &= "ValidatorEnable(document.getElementById('" & fec_fecha.ClientID & "_rfv_fecha'),true);"
            End If
            s_filtrarTemparios(bus_equipo.ValorSeleccionado)
        End If
    End Sub

    Protected Sub bti_guardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_guardar.Click
        s_guardar()
    End Sub

    Private Sub s_guardar()
        Dim l_str_error As String = ""
        Dim l_bol_valRequeridos As Boolean = False
        ' Both equipment and a template must be chosen, and the equipment must be on the contract;
        ' otherwise l_bol_valRequeridos stays False and the required-fields message is shown.
        If bus_equipo.ValorSeleccionado > 0 AndAlso bus_tempario.ValorSeleccionado > 0 Then
            Dim dttIdProy As DataTable = cnt_contratoEquipo.f_dttcnt_contratoEquipos("id_contrato=" & a_int_idRegistro & " and id_equipo=" & bus_equipo.ValorSeleccionado, "", "id,promedio", web.f_str_empresaActual("cnt_contratoEquipo"))
            If dttIdProy.Rows.Count > 0 Then
                l_bol_valRequeridos = True
                ' Only the first matching contract-equipment row is used, and its promedio serves
                ' below as the hour-meter increase per day.
                Dim l_cntE As New cnt_contratoEquipo(CInt(dttIdProy.Rows(0)("id")), web.f_int_usuarioActual)

                Dim l_equ As New equ_equipo(bus_equipo.ValorSeleccionado, -1)
                Dim l_cat As cat_catalogo_equipo

                Dim l_cntV As New cnt_visitaFija(web.f_int_usuarioActual)
                l_cat = New cat_catalogo_equipo(l_equ.a_int_id_catalogo_equipo, -1)
                l_cntV.a_int_id_catalogo_tempario = bus_tempario.ValorSeleccionado
                l_cntV.a_int_id_contratoEquipo = l_cntE.a_int_id
                ' Hour-meter planning applies only when the equipment tracks one and the option
                ' with value "0" is selected; every other case plans by date.
                If l_cat.a_bol_manejaHorometro And rbl_ajustarManuales.SelectedValue = "0" Then
                    ' Without a number in the hour-meter box the save stops with a message.
                    If Not IsNumeric(txt_horometro.Text) Then
                        lbl_mensaje.Text = Resources.res_mensajes.camposObligatorios & ": " & web.f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cnt_visitafija_horometro")
                        Exit Sub
                    End If
                    l_cntV.a_dbl_horometro = CDbl(txt_horometro.Text)
                    If l_cntE.a_dbl_promedio > 0 Then
                        ' This counts the days needed to reach the target reading at the average
                        ' pace, starting from the last reading date: a target of 1500, a current
                        ' reading of 1200 and an average of 10 give 30 days.
                        l_cntV.a_dat_fecha_ff = Equipo.f_dat_fechaUltimaLectura(l_equ.a_int_id, web.f_str_empresaActual("equ_trazabilidad")).AddDays((l_cntV.a_dbl_horometro - l_equ.a_dbl_horometroActual) / l_cntE.a_dbl_promedio)
                    Else
                        ' An average of zero or less cannot project a date, so the save stops.
                        lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "ValidarpromedioHoras")
                        Exit Sub
                    End If
                    l_cntV.a_bol_esPorTrabajo = True
                Else
                    l_cntV.a_dat_fecha_ff = fec_fecha.FechaSeleccionada
                    ' This projects the reading on the chosen date: a date 20 whole days after the
                    ' last reading, a current reading of 1200 and an average of 10 give 1400.
                    l_cntV.a_dbl_horometro = l_equ.a_dbl_horometroActual + l_cntE.a_dbl_promedio * (l_cntV.a_dat_fecha_ff - Equipo.f_dat_fechaUltimaLectura(l_equ.a_int_id, web.f_str_empresaActual("equ_trazabilidad"))).Days
                    l_cntV.a_bol_esPorTrabajo = False
                End If

                l_str_error = l_cntV.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("cnt_visitaFija"), Nothing)
                If l_str_error = "" Then
                    ' On success the accept event is raised with the entity name so the host page
                    ' can react.
                    MyBase.OnAceptar(New CommandEventArgs("cnt_visitaFija", True))
                    lbl_mensaje.Text = ""
                End If
            End If
        End If
        If l_str_error <> "" Then
            lbl_mensaje.Text = Resources.res_mensajes.errorGuardar & ": " & l_str_error
        Else
            If Not l_bol_valRequeridos Then
                lbl_mensaje.Text = Resources.res_mensajes.camposObligatorios & ": " & Resources.res_metadata.cat_catalogo_tempario_catalogo_tempario
            End If
        End If
    End Sub


    Protected Sub chb_mostrarTodo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chb_mostrarTodo.CheckedChanged
        ' Toggling show-all clears the planning choice. Checking it drops the template filter, and
        ' unchecking it reapplies the catalogue filter when equipment is selected.
        rbl_ajustarManuales.Items(0).Selected = False
        rbl_ajustarManuales.Items(1).Selected = False

        If chb_mostrarTodo.Checked Then
            bus_tempario.a_str_filtroTemporal = ""
            bus_tempario.a_bln_obligatorio = True
            bus_tempario.s_enlazar()
        Else
            If bus_equipo.ValorSeleccionado > 0 Then
                s_filtrarTemparios(bus_equipo.ValorSeleccionado)
            End If
        End If
    End Sub

    Protected Sub rbl_ajustarManuales_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbl_ajustarManuales.SelectedIndexChanged
        ' Reapplies the catalogue filter for the current equipment to the template search unless
        ' show-all is checked.
        s_filtrarTemparios(bus_equipo.ValorSeleccionado)
    End Sub
End Class
