' Moves a contract's end date and then adjusts its schedule. s_establecerParametro must run first:
' it sets the record id from the parameter, presets the date to the current end date and enables
' the accept button only for an id above zero. The click handler reloads the contract, checks the
' new date, saves it and then calls the schedule adjustment.
Imports samm_controles
Imports samm_web
Partial Class controles_cnt_pop_renovarContrato
    Inherits Componente

    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        MyBase.s_establecerParametro(p_str)
        s_inicializarControles()
        a_int_idRegistro = p_str
        If a_int_idRegistro > 0 Then
            Dim cntC As New capadatos.samm_datos.cnt_contrato(a_int_idRegistro, f_int_usuarioActual)
            fec_fecha.FechaSeleccionada = cntC.a_dat_fechaFin_ff
            lbl_mensaje.Text = ""
            bti_aceptar.Enabled = True
        Else
            lbl_mensaje.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "noContrato")
            bti_aceptar.Enabled = False
        End If
    End Sub

    Private Sub s_inicializarControles()
        lbl_fecha.Text = Resources.res_metadata.cnt_contrato_fechafin_ff
        lbl_ajustarManuales.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarManuales")
        rbl_ajustarManuales.Items(0).Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarPorHorometro")
        rbl_ajustarManuales.Items(1).Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "ajustarPorFecha")
    End Sub

    Protected Sub bti_aceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_aceptar.Click
        Dim cnt_contrato As New capadatos.samm_datos.cnt_contrato(a_int_idRegistro, f_int_usuarioActual)
        Dim fech As DateTime = fec_fecha.FechaSeleccionada
        Dim ajustarFecha As Integer = 1
        Dim str_mensaje As String = ""
        ' The new date must fall after both the contract start and the current moment; otherwise
        ' fechaInvalida is shown and nothing is saved.
        If cnt_contrato.a_dat_fechaInicio_ff < fech And Now < fech Then
            ' ajustarFecha is 1 when the new date extends past the current end date, and 0 when it
            ' equals or shortens it.
            ajustarFecha = IIf(cnt_contrato.a_dat_fechaFin_ff < fech, 1, 0)
            ' Only an unchanged or shortened date is checked with f_bol_otsContrato; when that
            ' returns true, the renovarContratoOt message blocks the save.
            If ajustarFecha = 0 AndAlso New samm_logica.Contrato().f_bol_otsContrato(cnt_contrato.a_int_id, fech, f_str_empresaActual) Then
                str_mensaje = f_str_textoDesdeArchivoRecurso("res_mensajes", "renovarContratoOt")
            End If
            If str_mensaje = "" Then
                cnt_contrato.a_dat_fechaFin_ff = fech
                str_mensaje = cnt_contrato.f_strActualizar
                ' A failed update shows its error; the schedule is adjusted only after a save.
                If str_mensaje = "" Then
                    ' The second argument is True when the selected option's value is "0". After
                    ' success the button stays disabled until s_establecerParametro runs again
                    ' with an id above zero.
                    samm_logica.Contrato.s_ajustarCronogramaXContrato(cnt_contrato, rbl_ajustarManuales.SelectedValue = "0", ajustarFecha, f_str_empresaActual("cnt_contratoEquipo"), f_str_empresaActual("cat_catalogo.tempario"), f_str_empresaActual("equ_equipo"), f_str_licencia(True), f_int_usuarioActual)
                    str_mensaje = f_str_textoDesdeArchivoRecurso("res_mensajes", "actualizacionSatisfactoria")
                    bti_aceptar.Enabled = False
                End If
            End If
        Else
            str_mensaje = f_str_textoDesdeArchivoRecurso("res_mensajes", "fechaInvalida")
        End If
            lbl_mensaje.Text = str_mensaje
    End Sub
End Class
