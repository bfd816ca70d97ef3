Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    ''' <summary>
    ''' Reglas de los contratos: programación de visitas, permisos del cronograma y órdenes de trabajo.
    ''' </summary>
    Partial Public Class Contrato

        ''' <summary>
        ''' Quita el equipo del contrato con sus visitas futuras sin orden de trabajo.
        ''' </summary>
        Public Shared Function f_str_eliminarEquipoContrato(ByVal p_int_idContratoEquipo As Integer, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Permiso del rol para la acción sobre el objeto.
        ''' </summary>
        Public Shared Function f_bol_permisoCronograma(ByVal p_int_idRol As Integer, ByVal p_str_objeto As String, ByVal p_str_accion As String) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
