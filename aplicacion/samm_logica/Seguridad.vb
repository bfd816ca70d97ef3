Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    ''' <summary>
    ''' Permisos del rol.
    ''' </summary>
    Public Class Seguridad

        ''' <summary>Permisos (objeto, accion) del rol cargado; Nothing antes de s_setPermisos.</summary>
        Private m_dtt_permisos As DataTable

        ''' <summary>
        ''' Carga los permisos del rol.
        ''' </summary>
        Public Sub s_setPermisos(ByVal p_int_idRol As Integer)
            m_dtt_permisos = tablas.f_dtt_ejecutarcomando("SELECT objeto, accion FROM seg_permiso WHERE active = 1 AND id_rol = @p0", p_int_idRol)
        End Sub

        ''' <summary>
        ''' Indica si el rol cargado tiene permiso para la acción sobre el objeto.
        ''' </summary>
        Public Function f_bln_tienePermiso(ByVal p_str_objeto As String, ByVal p_str_accion As String) As Boolean
            If m_dtt_permisos Is Nothing Then Return False
            For Each l_dtr_permiso As DataRow In m_dtt_permisos.Rows
                ' Sin distinguir mayúsculas, como compara la base.
                If String.Equals(CStr(l_dtr_permiso("objeto")), p_str_objeto, StringComparison.OrdinalIgnoreCase) AndAlso
                   String.Equals(CStr(l_dtr_permiso("accion")), p_str_accion, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
