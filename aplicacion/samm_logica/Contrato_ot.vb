Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Contrato

        ''' <summary>
        ''' Crea la orden de trabajo de la visita (Nothing si no se puede).
        ''' </summary>
        Public Shared Function f_OT_nuevaOT(ByVal p_obj_visita As cnt_visitaFija, ByVal p_int_idUsuario As Integer, ByVal p_str_licencia As String, ByVal p_str_eidEstado As String, ByVal p_str_eidPrioridad As String, ByVal p_str_eidOT As String) As doc_documento_ot
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Aprueba la orden de trabajo; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_aprobarDocumentoOT(ByVal p_obj_documento As doc_documento, ByVal p_int_idEstadoTipoDocumento As Integer, ByVal p_int_idUsuario As Integer, ByVal p_str_eid As String) As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
