Imports System.Data
Imports capadatos.samm_datos

Namespace samcore

    ''' <summary>
    ''' Diario técnico de una empresa: reportes técnicos de órdenes de trabajo.
    ''' </summary>
    Friend Class DiarioTecnico
        Implements IDiarioTecnico

        Private ReadOnly m_str_eid As String

        ''' <summary>
        ''' Diario de la empresa dada.
        ''' </summary>
        Public Sub New(ByVal p_str_eid As String)
            m_str_eid = If(p_str_eid, "")
        End Sub

        ''' <summary>
        ''' Crea el reporte técnico (número siguiente, como texto de 4 cifras) con su fecha, horómetro y
        ''' observación, y una fila de programación por orden, artículo y técnico; "ok|&lt;id del reporte&gt;" o el motivo.
        ''' </summary>
        Public Function f_str_crearReporteTecnico(ByVal p_lst_idDocumentos As ArrayList, ByVal p_lst_idCatalogos As ArrayList, ByVal p_lst_idTerceros As ArrayList, ByVal p_dat_fecha As Date, ByVal p_dbl_horometro As Double, ByVal p_str_observacion As String, ByVal p_str_2 As String, ByVal p_str_3 As String, ByVal p_bol_1 As Boolean, ByVal p_bol_2 As Boolean, ByVal p_str_4 As String, ByVal p_str_5 As String, ByVal p_str_6 As String, ByVal p_str_7 As String, ByVal p_str_8 As String) As String Implements IDiarioTecnico.f_str_crearReporteTecnico
            If p_lst_idDocumentos Is Nothing OrElse p_lst_idDocumentos.Count = 0 Then Return "El reporte técnico no tiene órdenes de trabajo."
            Try
                ' Una orden guardada sin número ni encabezado (la de la proyección de temparios) se completa aquí.
                Dim l_lst_ordenes As New List(Of DataRow)
                For Each l_obj_id As Object In p_lst_idDocumentos
                    Dim l_str_mensaje As String = samm_logica.Contrato.f_str_registrarOT(CInt(l_obj_id), m_str_eid)
                    If l_str_mensaje <> "" Then Return l_str_mensaje
                    l_lst_ordenes.Add(tablas.f_dtt_ejecutarcomando("SELECT o.id, o.id_equipo, IFNULL((SELECT MIN(t.[id_catalogo.tempario]) FROM [doc_documento_catalogo.tempario] t WHERE t.active = 1 AND t.id_documento = o.id), 0) AS tempario FROM [doc_documento.ot] o WHERE o.id = @p0", CInt(l_obj_id)).Rows(0))
                Next
                Dim l_int_numero As Integer = CInt(tablas.f_dtt_ejecutarcomando("SELECT IFNULL(MAX(CAST(numero AS UNSIGNED)), 0) + 1 FROM ort_reporteTecnico WHERE eid = @p0", m_str_eid).Rows(0)(0))
                Dim l_int_idReporte As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO ort_reporteTecnico (eid, numero, fecha_ff, horometro, observacion) VALUES (@p0, @p1, @p2, @p3, @p4)", m_str_eid, l_int_numero.ToString("0000"), p_dat_fecha, p_dbl_horometro, If(p_str_observacion, "")))
                ' Sin artículos o sin técnicos la fila lleva 0 en esa columna.
                Dim l_lst_catalogos As IEnumerable = If(p_lst_idCatalogos Is Nothing OrElse p_lst_idCatalogos.Count = 0, New Object() {0}, p_lst_idCatalogos)
                Dim l_lst_terceros As IEnumerable = If(p_lst_idTerceros Is Nothing OrElse p_lst_idTerceros.Count = 0, New Object() {0}, p_lst_idTerceros)
                For Each l_drw_orden As DataRow In l_lst_ordenes
                    For Each l_obj_catalogo As Object In l_lst_catalogos
                        For Each l_obj_tercero As Object In l_lst_terceros
                            tablas.f_lng_ejecutar("INSERT INTO ort_programacion (eid, id_reporteTecnico, [id_documento.ot], [id_catalogo.tempario], id_equipo, fecha_ff, id_catalogo, id_tercero) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                                                  m_str_eid, l_int_idReporte, l_drw_orden("id"), l_drw_orden("tempario"), l_drw_orden("id_equipo"), p_dat_fecha, CInt(l_obj_catalogo), CInt(l_obj_tercero))
                        Next
                    Next
                Next
                Return "ok|" & l_int_idReporte
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

    End Class

End Namespace
