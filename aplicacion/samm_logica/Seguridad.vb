Imports capadatos.samm_datos

Namespace samm_logica

    ''' <summary>
    ''' Permisos del rol.
    ''' </summary>
    Public Class Seguridad

        ''' <summary>
        ''' Carga los permisos del rol.
        ''' </summary>
        Public Sub s_setPermisos(ByVal p_int_idRol As Integer)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Indica si el rol cargado tiene permiso para la acción sobre el objeto.
        ''' </summary>
        Public Function f_bln_tienePermiso(ByVal p_str_objeto As String, ByVal p_str_accion As String) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
