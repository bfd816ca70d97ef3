Imports System.Data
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
            If p_obj_ot Is Nothing OrElse p_obj_ot.a_int_id = 0 Then Return "La orden de trabajo no existe."
            Try
                ' Cada repuesto vigente de la visita pasa a la orden con su cantidad y su precio.
                For Each l_drw_repuesto As DataRow In tablas.f_dtt_ejecutarcomando("SELECT id_catalogo, cantidad, precio FROM cnt_visitaFija_catalogo WHERE active = 1 AND id_visitaFija = @p0 ORDER BY id", p_obj_visita.a_int_id).Rows
                    tablas.f_lng_ejecutar("INSERT INTO doc_itemDocumento (eid, id_documento, id_catalogo, cantidad, precio, total) VALUES (@p0, @p1, @p2, @p3, @p4, @p3 * @p4)",
                                          If(p_str_eid, ""), p_obj_ot.a_int_id, l_drw_repuesto("id_catalogo"), l_drw_repuesto("cantidad"), l_drw_repuesto("precio"))
                Next
            Catch ex As Exception
                Return ex.Message
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Guarda el detalle del documento: el total de cada ítem vigente es su cantidad por su precio; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_guardarDetalleDocumento(ByVal p_int_idDocumento As Integer, ByVal p_str_licencia As String, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer, ByVal p_int_idTipoDocumento As Integer) As String
            If tablas.f_dtt_ejecutarcomando("SELECT id FROM doc_documento WHERE active = 1 AND id = @p0 AND id_tipoDocumento = @p1", p_int_idDocumento, p_int_idTipoDocumento).Rows.Count = 0 Then
                Return "El documento no existe."
            End If
            Try
                tablas.f_lng_ejecutar("UPDATE doc_itemDocumento SET total = cantidad * precio WHERE active = 1 AND id_documento = @p0", p_int_idDocumento)
            Catch ex As Exception
                Return ex.Message
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Totaliza el documento desde sus ítems vigentes (subtotal y total); guarda los totales si se pide; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_totalizarDocumento(ByVal p_int_idDocumento As Integer, ByVal p_bol_guardar As Boolean, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer) As String
            If tablas.f_dtt_ejecutarcomando("SELECT id FROM doc_documento WHERE active = 1 AND id = @p0", p_int_idDocumento).Rows.Count = 0 Then
                Return "El documento no existe."
            End If
            Try
                ' Sin impuestos ni descuentos en el documento: el total es el subtotal de los ítems.
                Dim l_dbl_subtotal As Double = CDbl(tablas.f_dtt_ejecutarcomando("SELECT IFNULL(SUM(total), 0) FROM doc_itemDocumento WHERE active = 1 AND id_documento = @p0", p_int_idDocumento).Rows(0)(0))
                If p_bol_guardar Then tablas.f_lng_ejecutar("UPDATE doc_documento SET subtotal = @p1, total = @p1 WHERE id = @p0", p_int_idDocumento, l_dbl_subtotal)
            Catch ex As Exception
                Return ex.Message
            End Try
            Return ""
        End Function

    End Class

End Namespace
