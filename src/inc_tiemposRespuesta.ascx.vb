' Shows the response-time rows of the current contract in a grid, one per priority with its time
' limit and strategy, and lets the user refresh, add, edit or deactivate them. The button handlers
' either configure the hosting page's popup or deactivate a row and rebind. Edit and delete are
' guarded by a positive selected grid value.
Imports capadatos
Imports samm_web

Partial Class controles_cnt_inc_tiemposRespuesta
    Inherits Componente


#Region "Eventos"
    Protected Sub bti_actualizar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_actualizar.Click
        s_enlazar(a_int_idRegistro)
        ' The selection is reset after rebinding so no stale index stays selected.
        gri_repuestos.a_int_indiceSeleccionado = -1
    End Sub
    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
        ' Deletion needs a row chosen in the grid, meaning a positive selected value.
        If gri_repuestos.a_int_valorSeleccionado > 0 Then
            s_eliminar()
        End If
    End Sub
    Protected Sub bti_nuevo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_nuevo.Click
        s_propiedadesPopup(True)
    End Sub
    Protected Sub bti_editar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_editar.Click
        If gri_repuestos.a_int_valorSeleccionado > 0 Then
            s_propiedadesPopup(False)
        End If
    End Sub
#End Region

#Region "Metodos"
    ''' <summary>
    ''' The grid is filled only when a_int_idRegistro is positive after the base call.
    ''' </summary>
    Public Overrides Sub s_enlazar(p_id As Integer)
        MyBase.s_enlazar(p_id)
        If a_int_idRegistro > 0 Then
            s_cargarGrilla()
        End If
    End Sub

    Private Sub s_cargarGrilla()
        Dim dtt_tabla As DataTable

        ' Only active rows of this contract are read. The columns carry the id first, then
        ' priority, time limit and strategy.
        dtt_tabla = samm_datos.cnt_tiempoRespuesta.f_dttcnt_tiempoRespuestas("active=1 and id_contrato=" & a_int_idRegistro, "", "id,doc_prioridadDocumento_prioridadDocumento,tiempolimite,doc_estrategiaPrioridad_estrategiaPrioridad", samm_web.web.f_str_empresaActual("cnt_tiempoRespuesta"))
        gri_repuestos.s_enlazar(dtt_tabla, False)
    End Sub

    ''' <summary>
    ''' The parameter is the contract id for a new row, or "contractId|rowId" for an edit, for
    ''' example "12|7".
    ''' </summary>
    Private Sub s_propiedadesPopup(ByVal p_bol_nuevo As Boolean)
        CType(Page, FormularioASPX).popup.a_bol_mostrarSAMM = False
        CType(Page, FormularioASPX).popup.a_str_control = "cnt/pop_tiempoRespuesta.ascx"
        CType(Page, FormularioASPX).popup.a_str_titulo = Resources.res_etiquetas_cnt.pop_tiempoRespuesta
        If p_bol_nuevo Then
            CType(Page, FormularioASPX).popup.a_str_parametro = a_int_idRegistro
        Else
            CType(Page, FormularioASPX).popup.a_str_parametro = a_int_idRegistro & "|" & gri_repuestos.a_int_valorSeleccionado
        End If
        CType(Page, FormularioASPX).popup.a_bol_visible = True
    End Sub

    ''' <summary>
    ''' The row is deactivated instead of removed, and the rebind then hides it because the grid
    ''' reads only active=1 rows.
    ''' </summary>
    Private Sub s_eliminar()
        Dim tiempoRespuesta = New samm_datos.cnt_tiempoRespuesta(gri_repuestos.a_int_valorSeleccionado, samm_web.web.f_int_usuarioActual())
        tiempoRespuesta.a_bol_active = False
        tiempoRespuesta.f_strActivar(Nothing)

        s_enlazar(a_int_idRegistro)
    End Sub
#End Region

End Class
