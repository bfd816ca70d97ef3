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
            Dim l_obj_equipo As New cnt_contratoEquipo(p_int_idContratoEquipo, p_int_idUsuario)
            l_obj_equipo.a_bol_active = False
            Dim l_str_error As String = l_obj_equipo.f_strActivar(Nothing)
            If l_str_error <> "" Then Return l_str_error
            ' Las visitas desde hoy que aún no tienen orden de trabajo dejan de estar vigentes;
            ' las pasadas y las que tienen OT quedan como historia del equipo.
            Try
                tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET active = 0 WHERE id_contratoEquipo = @p0 AND active = 1" &
                    " AND [id_documento.ot] = 0 AND fecha_ff >= @p1 AND (@p2 = '' OR eid = @p2)",
                    p_int_idContratoEquipo, Date.Today, If(p_str_eid, ""))
            Catch ex As Exception
                Return ex.Message
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Permiso del rol para la acción sobre el objeto.
        ''' </summary>
        Public Shared Function f_bol_permisoCronograma(ByVal p_int_idRol As Integer, ByVal p_str_objeto As String, ByVal p_str_accion As String) As Boolean
            Dim l_obj_seguridad As New Seguridad()
            l_obj_seguridad.s_setPermisos(p_int_idRol)
            Return l_obj_seguridad.f_bln_tienePermiso(p_str_objeto, p_str_accion)
        End Function

    End Class

End Namespace
