' Popup control that confirms removal of a fixed visit and performs it by marking the visit
' inactive, not by deleting it. It then raises the accept event with "eliminar" and the visit id.
Imports System.Data.Common
Imports System.Web.UI.WebControls
Imports samm_web
Partial Class controles_cnt_pop_eliminarVisita
    Inherits Componente
    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        MyBase.s_establecerParametro(p_str)
        Me.a_int_idRegistro = p_str
        ' The confirmation text is set only for a positive id.
        If Me.a_int_idRegistro > 0 Then
            Me.lbl_confirmar.Text = Resources.res_mensajes.confirmarEliminacion
        End If
    End Sub

    Protected Sub bti_eliminar_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles bti_eliminar.Click
        Dim obj_visita As New capadatos.samm_datos.cnt_visitaFija(Me.a_int_idRegistro, web.f_int_usuarioActual)
        obj_visita.a_bol_active = False
        obj_visita.f_strActivar(Nothing)
        MyBase.OnAceptar(Me, New CommandEventArgs("eliminar", Me.a_int_idRegistro))
    End Sub
End Class
