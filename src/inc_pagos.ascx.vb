' Lists the active payments of the current contract in a grid and lets the user refresh,
' deactivate, add or edit them. Add and edit set up the page's shared popup with the payment
' editor control, and the popup's accept event rebinds the grid. Edit and delete act only when the
' selected row has a positive value.
Imports capadatos.samm_datos
Imports samm_web

Partial Class controles_cnt_inc_pagos
    Inherits Componente

    Protected Sub bti_actualizar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_actualizar.Click
        s_enlazar(a_int_idRegistro)
        gri_pagos.a_int_indiceSeleccionado = -1
    End Sub

    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
        If gri_pagos.a_int_valorSeleccionado > 0 Then
            s_eliminar()
        End If
    End Sub

    Protected Sub bti_nuevo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_nuevo.Click
        s_propiedadesPopup(True)
    End Sub

    Protected Sub bti_editar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_editar.Click
        If gri_pagos.a_int_valorSeleccionado > 0 Then
            s_propiedadesPopup(False)
        End If
    End Sub

    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        MyBase.s_enlazar(p_id)
        ' A record id of zero or less skips the query, so the grid keeps whatever it showed
        ' before.
        If a_int_idRegistro > 0 Then
            s_cargarGrilla()
        End If
    End Sub

    Private Sub s_cargarGrilla()
        ' Only active payments of this contract are listed, ordered by fecha_ff, and the id is
        ' concatenated into the filter text.
        Dim l_dttPagos As DataTable = cnt_pagosContrato.f_dttcnt_pagosContratos("active=1 and id_contrato=" & a_int_idRegistro, "fecha_ff", "id,pagoscontrato,valor,fecha_ff", web.f_str_empresaActual("cnt_pagosaContrato"))
        gri_pagos.s_enlazar(l_dttPagos, False)
    End Sub

    Private Sub s_propiedadesPopup(ByVal p_bol_nuevo As Boolean)
        CType(Me.Page, FormularioASPX).popup.a_bol_mostrarSAMM = False
        CType(Me.Page, FormularioASPX).popup.a_str_control = "cnt/pop_contratoPagos.ascx"
        CType(Me.Page, FormularioASPX).popup.a_str_titulo = Resources.res_etiquetas_cnt.pop_contratoPagos
        If p_bol_nuevo Then
            CType(Me.Page, FormularioASPX).popup.a_str_parametro = CStr(a_int_idRegistro)
        Else
            ' Editing passes the contract and payment ids joined by a pipe, so contract 15 and
            ' payment 7 give "15|7", while a new payment passes only "15".
            CType(Me.Page, FormularioASPX).popup.a_str_parametro = CStr(a_int_idRegistro) & "|" & gri_pagos.a_int_valorSeleccionado
        End If
        CType(Me.Page, FormularioASPX).popup.a_bol_visible = True
    End Sub

    Private Sub s_eliminar()
        ' Deactivates the payment instead of removing it, then reloads the grid; an error is shown.
        Dim l_str_error As String = cnt_pagosContrato.f_strActivarXID(CStr(gri_pagos.a_int_valorSeleccionado), CStr(False), web.f_int_usuarioActual, Nothing)
        ' The grid is rebound before any error is shown, so it reflects the stored state either
        ' way.
        s_enlazar(a_int_idRegistro)
        If l_str_error <> "" Then lbl_mensaje.Text = Resources.res_mensajes.errorGuardar & ": " & l_str_error
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The handler is attached on every load because handlers added in code do not survive a
        ' postback.
        AddHandler CType(Me.Page, FormularioASPX).popup.aceptar, AddressOf pop_aceptar
    End Sub

    Protected Sub pop_aceptar(ByVal sender As Object, ByVal e As System.EventArgs)
        s_enlazar(a_int_idRegistro)
    End Sub
End Class
