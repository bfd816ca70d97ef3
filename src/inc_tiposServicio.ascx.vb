' Lists the active service types of one contract in a grid and lets the user refresh, add, edit or
' delete them. The contract id in a_int_idRegistro comes from the base class through s_enlazar,
' and every button reads it. Edit and delete act on the grid's selected row, and both do nothing
' when no row is selected. New and edit only fill in and show the page's shared popup, which hosts
' another control. Delete clears the record's active flag and reloads the grid.
Imports capadatos
Imports samm_web


Partial Class controles_cnt_inc_tiposServicio
    Inherits Componente

    Protected Sub bti_actualizar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_actualizar.Click
        ' Clearing the selection after the rebind makes the user pick a row again before editing
        ' or deleting.
        s_enlazar(a_int_idRegistro)
        gri_repuestos.a_int_indiceSeleccionado = -1
    End Sub

    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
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

#Region "Métodos Predeterminados"
    ''' <summary>
    ''' The base call stores the id first; with an id of 0 or less the grid is not reloaded and
    ''' keeps whatever it showed.
    ''' </summary>
    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        MyBase.s_enlazar(p_id)
        If a_int_idRegistro > 0 Then
            s_cargarGrilla()
        End If
    End Sub

    Private Sub s_cargarGrilla()
        ' Only rows with active=1 for this contract are read, so rows cleared by s_eliminar drop
        ' out of the grid.
        Dim dtt_datos As DataTable = capadatos.samm_datos.cnt_contrato_tipoServicio.f_dttcnt_contrato_tipoServicios("active=1 and id_contrato=" & a_int_idRegistro, "", "id,gen_tiposervicio_tiposervicio,gen_tiposervicio_tienegarantia,gen_tiposervicio_diasgarantia,cat_listaprecio_listaprecio,cat_listaprecio_porcentajedescuento", web.f_str_empresaActual("cnt_contrato"))
        gri_repuestos.s_enlazar(dtt_datos, False)
    End Sub
#End Region

#Region "Métodos Propios"

    Private Sub s_propiedadesPopup(ByVal p_bol_nuevo As Boolean)

        ' All popup settings are assigned before a_bol_visible is set to true at the end.
        CType(Page, samm_web.FormularioASPX).popup.a_bol_mostrarSAMM = False
        CType(Page, samm_web.FormularioASPX).popup.a_str_control = "cnt/pop_contratoServicio.ascx"
        CType(Page, samm_web.FormularioASPX).popup.a_str_titulo = Resources.res_etiquetas_cnt.pop_contratoServicio
        If p_bol_nuevo Then
            ' A new record gets only the contract id, for example "12"; an edit gets "12|5", the
            ' contract id and the selected row's id joined by a pipe.
            CType(Page, samm_web.FormularioASPX).popup.a_str_parametro = a_int_idRegistro
        Else
            CType(Page, samm_web.FormularioASPX).popup.a_str_parametro = a_int_idRegistro & "|" & gri_repuestos.a_int_valorSeleccionado
        End If
        CType(Page, samm_web.FormularioASPX).popup.a_bol_visible = True
    End Sub

    Private Sub s_eliminar()
        ' The record is loaded by the selected row id with the current user, marked inactive and
        ' saved through f_strActivar; the returned string is not checked before the grid is
        ' rebound.
        Dim oca_contratoServicio As New capadatos.samm_datos.cnt_contrato_tipoServicio(Me.gri_repuestos.a_int_valorSeleccionado, web.f_int_usuarioActual())
        oca_contratoServicio.a_bol_active = False

        oca_contratoServicio.f_strActivar()
        s_enlazar(a_int_idRegistro)
    End Sub
#End Region

End Class
