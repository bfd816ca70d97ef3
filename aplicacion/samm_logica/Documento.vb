Imports capadatos.samm_datos

Namespace samm_logica

    ''' <summary>
    ''' Documentos: ítems y totales.
    ''' </summary>
    Public Class Documento

        ''' <summary>
        ''' Agrega los repuestos de la visita como ítems de la orden; "" o el motivo.
        ''' </summary>
        Public Function f_str_insertarItemContrato(ByVal p_obj_visita As cnt_visitaFija, ByVal p_obj_ot As doc_documento_ot, ByVal p_str_licencia As String, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Guarda el detalle del documento; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_guardarDetalleDocumento(ByVal p_int_idDocumento As Integer, ByVal p_str_licencia As String, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer, ByVal p_int_idTipoDocumento As Integer) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Totaliza el documento desde sus ítems; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_totalizarDocumento(ByVal p_int_idDocumento As Integer, ByVal p_bol_guardar As Boolean, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer) As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
