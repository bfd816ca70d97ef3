' Lists the catalog entries linked to the current contract in a grid and lets the user refresh
' them, add or edit one through a popup, or deactivate one. Every button handler ends in one of
' two paths: configuring the hosting page's popup, or changing data and rebinding. Edit and delete
' act only when the grid reports a positive selected value. The popup parameter is the contract id
' alone for a new entry, or the contract id and entry id joined by a pipe for an edit, which is
' the format pop_contratoRepuesto parses.
Imports capadatos
Imports samm_web

Partial Class controles_cnt_inc_repuestos
    Inherits Componente


#Region "Eventos"
    Protected Sub bti_actualizar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_actualizar.Click
        s_enlazar(a_int_idRegistro)
        ' The selection is cleared after rebinding so a previous index does not stay marked on the
        ' reloaded rows.
        gri_repuestos.a_int_indiceSeleccionado = -1
    End Sub
    Protected Sub bti_eliminar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
        ' A selected value of zero or less means no row is chosen, so nothing is deleted.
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
    ''' After the base call, the grid loads only for a positive a_int_idRegistro, so an id of 0
    ''' leaves it untouched.
    ''' </summary>
    Public Overrides Sub s_enlazar(p_id As Integer)
        MyBase.s_enlazar(p_id)
        If a_int_idRegistro > 0 Then
            s_cargarGrilla()
        End If
    End Sub

    Private Sub s_cargarGrilla()
        Dim dtt_tabla As DataTable

        ' Only active rows of the current contract are read, so a deleted entry leaves the list.
        ' The column list fixes which fields the grid table carries, with id first.
        dtt_tabla = samm_datos.cnt_contrato_catalogo.f_dttcnt_contrato_catalogos("active=1 and id_contrato=" & a_int_idRegistro, "", "id,cat_catalogo_catalogo,incluida,consumida,saldo,precioventa,notas", samm_web.web.f_str_empresaActual("cnt_contrato"))
        gri_repuestos.s_enlazar(dtt_tabla, False)
    End Sub

    ''' <summary>
    ''' Every popup setting is written to the hosting FormularioASPX page before a_bol_visible shows
    ''' it. For contract 12, a new entry sends "12", and editing entry 40 sends "12|40".
    ''' </summary>
    Private Sub s_propiedadesPopup(ByVal p_bol_nuevo As Boolean)
        CType(Page, FormularioASPX).popup.a_bol_mostrarSAMM = False
        CType(Page, FormularioASPX).popup.a_str_control = "cnt/pop_contratoRepuesto.ascx"
        CType(Page, FormularioASPX).popup.a_str_titulo = Resources.res_etiquetas_cnt.pop_contratoRepuesto
        If p_bol_nuevo Then
            CType(Page, FormularioASPX).popup.a_str_parametro = a_int_idRegistro
        Else
            'OJO en este caso se envía el id_cntContrato y el id del Contrato repuesto que se desea actualizar 
            CType(Page, FormularioASPX).popup.a_str_parametro = a_int_idRegistro & "|" & gri_repuestos.a_int_valorSeleccionado
        End If
        CType(Page, FormularioASPX).popup.a_bol_visible = True
    End Sub

    ''' <summary>
    ''' This is a soft delete. The entry is loaded by the selected id for the current user, its
    ''' active flag is cleared, and it is saved through f_strActivar, so the rebind's active=1
    ''' filter drops it.
    ''' </summary>
    Private Sub s_eliminar()
        Dim rep = New samm_datos.cnt_contrato_catalogo(gri_repuestos.a_int_valorSeleccionado, samm_web.web.f_int_usuarioActual())
        rep.a_bol_active = False
        rep.f_strActivar(Nothing)

        s_enlazar(a_int_idRegistro)
    End Sub
#End Region
End Class
