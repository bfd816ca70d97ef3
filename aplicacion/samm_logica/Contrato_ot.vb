Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Contrato

        ''' <summary>
        ''' Crea la orden de trabajo de la visita (Nothing si no se puede).
        ''' </summary>
        Public Shared Function f_OT_nuevaOT(ByVal p_obj_visita As cnt_visitaFija, ByVal p_int_idUsuario As Integer, ByVal p_str_licencia As String, ByVal p_str_eidEstado As String, ByVal p_str_eidPrioridad As String, ByVal p_str_eidOT As String) As doc_documento_ot
            ' Sin visita, o con una OT ya asociada, no se crea otra.
            If p_obj_visita Is Nothing OrElse p_obj_visita.a_int_id = 0 OrElse p_obj_visita.a_int_id_documento_ot > 0 Then Return Nothing
            ' The visit links to its contract equipment, and that links to the contract. The
            ' contract gives the OT subtype and its initial state, and the contract equipment
            ' gives the equipment.
            Dim l_obj_cntEquipo As New cnt_contratoEquipo(p_obj_visita.a_int_id_contratoEquipo, -1)
            Dim l_obj_contrato As New cnt_contrato(l_obj_cntEquipo.a_int_id_contrato, -1)
            ' El subtipo de OT del contrato da el prefijo; sin él no hay OT.
            Dim l_dtt_subtipo As DataTable = tablas.f_dtt_ejecutarcomando("SELECT prefijo FROM doc_subtipoDocumento WHERE active = 1 AND id = @p0 AND id_tipoDocumento = @p1", l_obj_contrato.a_int_id_subtipoDocumento, CInt(doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT))
            ' If the contract's subtype is not an active subtype of the OT document type, the
            ' method stops before writing anything, so no partial OT is left behind.
            If l_dtt_subtipo.Rows.Count = 0 Then Return Nothing
            Dim l_obj_equipo As New equ_equipo(l_obj_cntEquipo.a_int_id_equipo, -1)
            ' The new OT takes its subtype and initial state from the contract. It takes its
            ' equipment, branch, system and client from the equipment. Its date is the visit date.
            Dim l_obj_ot As New doc_documento_ot(p_int_idUsuario)
            l_obj_ot.a_int_id_tipodocumento = doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT
            l_obj_ot.a_int_id_subtipoDocumento = l_obj_contrato.a_int_id_subtipoDocumento
            l_obj_ot.a_int_id_estadoTipoDocumento = l_obj_contrato.a_int_id_estadoTipoDocumento_inicial
            ' The prefix comes from the subtype row. f_str_registrarOT later uses this prefix
            ' together with eid to choose the document number.
            l_obj_ot.a_str_prefijo = CStr(l_dtt_subtipo.Rows(0)("prefijo"))
            l_obj_ot.a_dat_fecha_fh = p_obj_visita.a_dat_fecha_ff
            l_obj_ot.a_int_id_equipo = l_obj_equipo.a_int_id
            l_obj_ot.a_int_id_sucursal = l_obj_equipo.a_int_id_sucursal
            l_obj_ot.a_int_id_sistema = l_obj_equipo.a_int_id_sistema
            l_obj_ot.a_int_id_tercero_cliente = l_obj_equipo.a_int_id_tercero
            ' f_strInsertar returns "" on success. Any message makes the method return Nothing.
            If l_obj_ot.f_strInsertar(p_str_licencia, p_str_eidOT, Nothing) <> "" Then Return Nothing
            ' This must run after the insert, because f_str_registrarOT reads the saved row back
            ' from [doc_documento.ot] by its new id.
            If f_str_registrarOT(l_obj_ot.a_int_id, p_str_eidPrioridad) <> "" Then Return Nothing
            ' El tempario de la visita queda como el trabajo de la OT.
            If p_obj_visita.a_int_id_catalogo_tempario > 0 Then
                Dim l_obj_tempario As New doc_documento_catalogo_tempario(p_int_idUsuario)
                l_obj_tempario.a_int_id_documento = l_obj_ot.a_int_id
                l_obj_tempario.a_int_id_catalogo_tempario = p_obj_visita.a_int_id_catalogo_tempario
                l_obj_tempario.f_strInsertar(p_str_licencia, p_str_eidOT, Nothing)
            End If
            ' Saving the OT id on the visit makes the guard at the top return Nothing on later
            ' calls for this visit, so one visit never gets two OTs.
            p_obj_visita.a_int_id_documento_ot = l_obj_ot.a_int_id
            If p_obj_visita.f_strActualizar() <> "" Then Return Nothing
            ' The result is a new object built from the stored id and the user, not the object
            ' used for the insert.
            Return New doc_documento_ot(l_obj_ot.a_int_id, p_int_idUsuario)
        End Function

        ''' <summary>
        ''' Aprueba la orden de trabajo; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_aprobarDocumentoOT(ByVal p_obj_documento As doc_documento, ByVal p_int_idEstadoTipoDocumento As Integer, ByVal p_int_idUsuario As Integer, ByVal p_str_eid As String) As String
            ' A Nothing document is queried as id 0 rather than raising an error.
            Dim l_int_id As Integer = If(p_obj_documento Is Nothing, 0, p_obj_documento.a_int_id)
            ' An empty or Nothing eid turns the eid filter off through the @p2 = '' test.
            Dim l_dtt_documento As DataTable = tablas.f_dtt_ejecutarcomando("SELECT aprobado FROM doc_documento WHERE active = 1 AND id = @p0 AND id_tipoDocumento = @p1 AND (@p2 = '' OR eid = @p2)", l_int_id, CInt(doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT), If(p_str_eid, ""))
            If l_dtt_documento.Rows.Count = 0 Then Return "La orden de trabajo no existe."
            ' Approval happens only once. An already approved OT gets a reason back and nothing is
            ' written.
            If CBool(l_dtt_documento.Rows(0)("aprobado")) Then Return "La orden de trabajo ya está aprobada."
            ' The target state must be an active state that belongs to the OT document type.
            If tablas.f_dtt_ejecutarcomando("SELECT id FROM doc_estadoTipoDocumento WHERE active = 1 AND id = @p0 AND id_tipoDocumento = @p1", p_int_idEstadoTipoDocumento, CInt(doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT)).Rows.Count = 0 Then
                Return "El estado no es un estado de orden de trabajo."
            End If
            ' The validations above run outside the Try. Only the two updates have their exception
            ' message returned as the reason.
            Try
                ' La aprobación deja el estado en el encabezado y en la OT, con quién y cuándo aprobó.
                tablas.f_lng_ejecutar("UPDATE doc_documento SET aprobado = 1, id_estadoTipoDocumento = @p1, id_usuario_aprobacion = @p2, fechaAprobacion_ff = NOW() WHERE id = @p0", l_int_id, p_int_idEstadoTipoDocumento, p_int_idUsuario)
                ' The chosen state is copied into the OT table as well, so the header and the OT
                ' row show the same state.
                tablas.f_lng_ejecutar("UPDATE [doc_documento.ot] SET id_estadoTipoDocumento = @p1 WHERE id = @p0", l_int_id, p_int_idEstadoTipoDocumento)
            Catch ex As Exception
                Return ex.Message
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Completa una OT recién guardada en [doc_documento.ot]: su tipo, el número siguiente de su
        ''' prefijo, la primera prioridad de OT vigente si no tiene, y su encabezado en doc_documento con
        ''' el mismo id; "" o el motivo.
        ''' </summary>
        Friend Shared Function f_str_registrarOT(ByVal p_int_idOT As Integer, ByVal p_str_eidPrioridad As String) As String
            Try
                Dim l_dtt_ot As DataTable = tablas.f_dtt_ejecutarcomando("SELECT eid, prefijo, documento_numero, id_prioridadDocumento FROM [doc_documento.ot] WHERE id = @p0", p_int_idOT)
                If l_dtt_ot.Rows.Count = 0 Then Return "La orden de trabajo " & p_int_idOT & " no existe."
                Dim l_drw_ot As DataRow = l_dtt_ot.Rows(0)
                ' The row's stored number is kept unless it is 0.
                Dim l_int_numero As Integer = CInt(l_drw_ot("documento_numero"))
                If l_int_numero = 0 Then
                    ' The next number is the highest existing number for the same eid and prefix,
                    ' plus one. For example, if numbers 5 and 7 exist, the new number is 8. With
                    ' no rows, IFNULL gives 0 + 1 = 1. The row being numbered holds 0, so it does
                    ' not raise the maximum.
                    l_int_numero = CInt(tablas.f_dtt_ejecutarcomando("SELECT IFNULL(MAX(documento_numero), 0) + 1 FROM [doc_documento.ot] WHERE eid = @p0 AND prefijo = @p1", l_drw_ot("eid"), l_drw_ot("prefijo")).Rows(0)(0))
                End If
                Dim l_int_prioridad As Integer = CInt(l_drw_ot("id_prioridadDocumento"))
                ' A missing priority (0) is replaced by the active OT priority with the lowest id,
                ' filtered by eid unless it is empty. If none exists, 0 is saved.
                If l_int_prioridad = 0 Then
                    Dim l_dtt_prioridad As DataTable = tablas.f_dtt_ejecutarcomando("SELECT id FROM doc_prioridadDocumento WHERE active = 1 AND id_tipoDocumento = @p0 AND (@p1 = '' OR eid = @p1) ORDER BY id", CInt(doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT), If(p_str_eidPrioridad, ""))
                    If l_dtt_prioridad.Rows.Count > 0 Then l_int_prioridad = CInt(l_dtt_prioridad.Rows(0)("id"))
                End If
                ' The OT document type is written here too, so the header copied below carries it.
                tablas.f_lng_ejecutar("UPDATE [doc_documento.ot] SET id_tipoDocumento = @p1, documento_numero = @p2, id_prioridadDocumento = @p3 WHERE id = @p0", p_int_idOT, CInt(doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT), l_int_numero, l_int_prioridad)
                ' The header is inserted with the same id as the OT row. Because of NOT EXISTS, a
                ' repeated call adds no second header.
                tablas.f_lng_ejecutar("INSERT INTO doc_documento (id, eid, id_tipoDocumento, id_subtipoDocumento, id_estadoTipoDocumento, prefijo, documento_numero, fecha_fh, fechaCierre_ff) " &
                                      "SELECT o.id, o.eid, o.id_tipoDocumento, o.id_subtipoDocumento, o.id_estadoTipoDocumento, o.prefijo, o.documento_numero, o.fecha_fh, o.fechaCierre_ff FROM [doc_documento.ot] o " &
                                      "WHERE o.id = @p0 AND NOT EXISTS (SELECT 1 FROM doc_documento d WHERE d.id = o.id)", p_int_idOT)
                Return ""
            Catch ex As Exception
                ' Any database error from the reads or writes comes back as its message instead of
                ' being thrown.
                Return ex.Message
            End Try
        End Function

    End Class

End Namespace
