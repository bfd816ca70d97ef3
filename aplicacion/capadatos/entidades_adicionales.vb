Namespace capadatos.samm_datos

    Partial Public Class cnt_pagosContrato

        ''' <summary>
        ''' Activa o desactiva el pago con ese id; "" o el mensaje del error.
        ''' </summary>
        Public Shared Function f_strActivarXID(ByVal p_str_id As String, ByVal p_str_active As String, ByVal p_int_idUsuario As Integer, ByVal p_obj_transaccion As Object) As String
            Dim l_obj_pago As New cnt_pagosContrato(CInt(p_str_id), p_int_idUsuario)
            l_obj_pago.a_bol_active = CBool(p_str_active)
            Return l_obj_pago.f_strActivar(p_obj_transaccion)
        End Function

    End Class

    Partial Public Class equ_equipo

        ''' <summary>
        ''' Empresa del equipo.
        ''' </summary>
        Public Function f_str_getEid() As String
            Return m_str_eid
        End Function

    End Class

    Partial Public Class equ_trazabilidad

        ''' <summary>
        ''' Tipos de movimiento de un equipo.
        ''' </summary>
        Public Enum TipoTrazabilidad
            ot = 1
        End Enum

    End Class

    Partial Public Class doc_subtipoDocumento

        ''' <summary>
        ''' Tipos de documento de los subtipos.
        ''' </summary>
        Public Enum SubtipoDocumento
            TipoDocumentoOT = 2
        End Enum

    End Class

End Namespace
