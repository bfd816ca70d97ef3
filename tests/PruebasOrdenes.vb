Imports Xunit
Imports capadatos.samm_datos
Imports samm_logica

''' <summary>
''' Órdenes de trabajo de las visitas (creación, aprobación, ítems, totales) y reportes técnicos.
''' </summary>
Public Class PruebasOrdenes

    ''' <summary>
    ''' xUnit builds one instance per fact, so the data is prepared again before every test in this
    ''' class.
    ''' </summary>
    Public Sub New()
        Datos.s_preparar()
    End Sub

    ''' <summary>
    ''' Visita nueva del equipo del contrato dado, con sus repuestos (cantidad, precio, activo).
    ''' </summary>
    Private Function f_obj_visita(ByVal p_int_idContratoEquipo As Integer, ParamArray p_dbl_repuestos As Double()()) As cnt_visitaFija
        ' Every visit built here uses template 3 and is dated 2 March 2027; that date is what the
        ' order header later shows as fecha_fh.
        Dim l_obj_visita As New cnt_visitaFija(1)
        l_obj_visita.a_int_id_contratoEquipo = p_int_idContratoEquipo
        l_obj_visita.a_int_id_catalogo_tempario = 3
        l_obj_visita.a_dat_fecha_ff = #3/2/2027#
        l_obj_visita.f_strInsertar("", "1", Nothing)
        For Each l_dbl_repuesto As Double() In p_dbl_repuestos
            ' Each spare-part array is read by position: 0 is quantity, 1 is unit price and 2 is
            ' the active flag, converted to an integer. All of them point to catalog item 1.
            tablas.f_lng_ejecutar("INSERT INTO cnt_visitaFija_catalogo (eid, id_visitaFija, id_catalogo, cantidad, precio, active) VALUES ('1', @p0, 1, @p1, @p2, @p3)", l_obj_visita.a_int_id, l_dbl_repuesto(0), l_dbl_repuesto(1), CInt(l_dbl_repuesto(2)))
        Next
        ' The visit is reloaded from the database so the returned object carries the stored id and
        ' links, not only the fields set above.
        Return New cnt_visitaFija(l_obj_visita.a_int_id, 1)
    End Function

    <Fact>
    Public Sub OrdenDeLaVisitaNumeradaConSuEncabezadoYUnaSolaVez()
        Dim l_obj_visita As cnt_visitaFija = f_obj_visita(1)
        ' Creates the order for the visit; a Nothing result means no order was made, which the
        ' later asserts use as the failure signal.
        Dim l_obj_ot As doc_documento_ot = Contrato.f_OT_nuevaOT(l_obj_visita, 1, "", "1", "1", "1")
        Assert.NotNull(l_obj_ot)
        ' "anterior" is the highest number among earlier rows with prefix OT, so the next assert
        ' can check that numbering goes up by one.
        Dim l_drw_ot As DataRow = tablas.f_dtt_ejecutarcomando("SELECT o.*, d.documento_numero AS numeroEncabezado, d.id_subtipoDocumento AS subtipoEncabezado, (SELECT MAX(x.documento_numero) FROM [doc_documento.ot] x WHERE x.prefijo = 'OT' AND x.id < o.id) AS anterior FROM [doc_documento.ot] o JOIN doc_documento d ON d.id = o.id WHERE o.id = @p0", l_obj_ot.a_int_id).Rows(0)
        ' Subtipo 3 (prefijo OT) y estado 1 del contrato 1; prioridad Alta; equipo 1 en la sucursal 1 del cliente 1.
        Assert.Equal({"OT", "2", "3", "1", "1", "1", "1", "1", "2027-03-02"}, {l_drw_ot("prefijo"), l_drw_ot("id_tipoDocumento"), l_drw_ot("id_subtipoDocumento"), l_drw_ot("id_estadoTipoDocumento"), l_drw_ot("id_prioridadDocumento"), l_drw_ot("id_equipo"), l_drw_ot("id_sucursal"), l_drw_ot("id_tercero_cliente"), CDate(l_drw_ot("fecha_fh")).ToString("yyyy-MM-dd")}.Select(Function(v) CStr(v)).ToArray())
        ' For example, if the highest earlier OT number is 1001, this order must be 1002.
        Assert.Equal(CInt(l_drw_ot("anterior")) + 1, CInt(l_drw_ot("documento_numero")))
        ' The order row and its header row in doc_documento must carry the same number.
        Assert.Equal(l_drw_ot("documento_numero"), l_drw_ot("numeroEncabezado"))
        ' Creating the order also writes its id back onto the visit.
        Assert.Equal(l_obj_ot.a_int_id, New cnt_visitaFija(l_obj_visita.a_int_id, 1).a_int_id_documento_ot)
        ' The visit's template (3) is copied into the order's template link.
        Assert.Equal(3, CInt(Datos.f_obj_valor("SELECT [id_catalogo.tempario] FROM [doc_documento_catalogo.tempario] WHERE id_documento = @p0", l_obj_ot.a_int_id)))
        ' La visita ya tiene OT: no se crea otra.
        Assert.Null(Contrato.f_OT_nuevaOT(New cnt_visitaFija(l_obj_visita.a_int_id, 1), 1, "", "1", "1", "1"))
    End Sub

    <Fact>
    Public Sub SinSubtipoEnElContratoNoHayOrden()
        ' The new contract is saved without a subtype, and the asserts below expect that to stop
        ' order creation.
        Dim l_obj_contrato As New cnt_contrato(1)
        l_obj_contrato.f_strInsertar("", "1", Nothing)
        Dim l_obj_cntEquipo As New cnt_contratoEquipo(1)
        l_obj_cntEquipo.a_int_id_contrato = l_obj_contrato.a_int_id
        l_obj_cntEquipo.a_int_id_equipo = 2
        l_obj_cntEquipo.f_strInsertar("", "1", Nothing)
        Dim l_obj_visita As cnt_visitaFija = f_obj_visita(l_obj_cntEquipo.a_int_id)
        ' With no subtype, no order is made and the visit keeps order id 0.
        Assert.Null(Contrato.f_OT_nuevaOT(l_obj_visita, 1, "", "1", "1", "1"))
        Assert.Equal(0, New cnt_visitaFija(l_obj_visita.a_int_id, 1).a_int_id_documento_ot)
    End Sub

    <Fact>
    Public Sub ItemsTotalesYAprobacionDeLaOrden()
        ' Three parts: 2 × 45000 active, 1 × 10 inactive, and 1.5 × 1000 active.
        Dim l_obj_visita As cnt_visitaFija = f_obj_visita(1, {2.0, 45000.0, 1}, {1.0, 10.0, 0}, {1.5, 1000.0, 1})
        Dim l_obj_ot As doc_documento_ot = Contrato.f_OT_nuevaOT(l_obj_visita, 1, "", "1", "1", "1")
        ' Solo los repuestos vigentes pasan a la orden, a su precio.
        Assert.Equal("", New Documento().f_str_insertarItemContrato(l_obj_visita, l_obj_ot, "", "1", 1))
        Assert.Equal("", Documento.f_str_guardarDetalleDocumento(l_obj_ot.a_int_id, "", "1", 1, l_obj_ot.a_int_id_tipodocumento))
        Assert.Equal("", Documento.f_str_totalizarDocumento(l_obj_ot.a_int_id, True, "1", 1))
        ' Only the active parts become items: 2 × 45000 = 90000 and 1.5 × 1000 = 1500, and the
        ' inactive 10 does not appear.
        Assert.Equal("90000;1500", String.Join(";", From r As DataRow In tablas.f_dtt_ejecutarcomando("SELECT total FROM doc_itemDocumento WHERE id_documento = @p0 ORDER BY id", l_obj_ot.a_int_id).Rows Select CStr(r("total"))))
        ' Subtotal and total both equal 90000 + 1500 = 91500.
        Assert.Equal("91500|91500", CStr(Datos.f_obj_valor("SELECT CONCAT(subtotal, '|', total) FROM doc_documento WHERE id = @p0", l_obj_ot.a_int_id)))
        ' Id 0 returns this message instead of totaling anything.
        Assert.Equal("El documento no existe.", Documento.f_str_totalizarDocumento(0, True, "1", 1))
        ' Aprobada una vez, con el estado dado; un estado que no es de OT o una segunda aprobación se rechazan.
        Assert.NotEqual("", Contrato.f_str_aprobarDocumentoOT(New doc_documento(l_obj_ot.a_int_id, 1), 4, 1, "1"))
        Assert.Equal("", Contrato.f_str_aprobarDocumentoOT(New doc_documento(l_obj_ot.a_int_id, 1), 2, 1, "1"))
        ' After approval, aprobado is 1, both the header and the order carry state 2, and user 1
        ' is recorded as the approver.
        Assert.Equal("1|2|2|1", CStr(Datos.f_obj_valor("SELECT CONCAT(d.aprobado, '|', d.id_estadoTipoDocumento, '|', o.id_estadoTipoDocumento, '|', d.id_usuario_aprobacion) FROM doc_documento d JOIN [doc_documento.ot] o ON o.id = d.id WHERE d.id = @p0", l_obj_ot.a_int_id)))
        ' A second approval of the same order returns this message.
        Assert.Equal("La orden de trabajo ya está aprobada.", Contrato.f_str_aprobarDocumentoOT(New doc_documento(l_obj_ot.a_int_id, 1), 2, 1, "1"))
    End Sub

    <Fact>
    Public Sub ReporteTecnicoNumeradoConUnaFilaPorOrdenYArticulo()
        ' Orden como la guarda la proyección de temparios: sin número ni encabezado.
        Dim l_obj_ot As New doc_documento_ot(1)
        ' The order is saved with a subtype, prefix and equipment but no number; the last assert
        ' checks that the report gives it one.
        l_obj_ot.a_int_id_subtipoDocumento = 3
        l_obj_ot.a_str_prefijo = "OT"
        l_obj_ot.a_int_id_equipo = 1
        l_obj_ot.f_strInsertar("", "1", Nothing)
        ' Links template 4 to the order, so the report's schedule rows carry template 4.
        tablas.f_lng_ejecutar("INSERT INTO [doc_documento_catalogo.tempario] (eid, id_documento, [id_catalogo.tempario]) VALUES ('1', @p0, 4)", l_obj_ot.a_int_id)
        Dim l_obj_diario As samcore.IDiarioTecnico = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(1, "1", "")
        ' With empty lists, creating the report must not return the "ok|" prefix.
        Assert.False(l_obj_diario.f_str_crearReporteTecnico(New ArrayList(), New ArrayList(), New ArrayList(), #3/2/2027#, 1600, "", "", "", False, False, "", "", "", "", "").StartsWith("ok|"))
        ' On success the result is "ok|" followed by the new report id, which the next lines split
        ' out.
        Dim l_str_resultado As String = l_obj_diario.f_str_crearReporteTecnico(New ArrayList({l_obj_ot.a_int_id}), New ArrayList({"1", "4"}), New ArrayList({1}), #3/2/2027#, 1600, "Observación", "", "", False, False, "", "", "", "", "")
        Assert.StartsWith("ok|", l_str_resultado)
        Dim l_int_idReporte As Integer = CInt(l_str_resultado.Split("|"c)(1))
        Dim l_drw_reporte As DataRow = tablas.f_dtt_ejecutarcomando("SELECT numero, horometro, observacion, (SELECT MAX(CAST(x.numero AS UNSIGNED)) FROM ort_reporteTecnico x WHERE x.id < r.id) AS anterior FROM ort_reporteTecnico r WHERE id = @p0", l_int_idReporte).Rows(0)
        ' The number is the previous highest plus one, padded to four digits: after 7 comes
        ' "0008".
        Assert.Equal((CInt(l_drw_reporte("anterior")) + 1).ToString("0000"), l_drw_reporte("numero"))
        Assert.Equal("1600|Observación", l_drw_reporte("horometro") & "|" & l_drw_reporte("observacion"))
        ' One schedule row per catalog item: items 1 and 4 each get template 4, equipment 1 and
        ' third party 1.
        Assert.Equal("1:4:1:1;4:4:1:1", String.Join(";", From r As DataRow In ort_programacion.f_dttort_programaciones("id_reporteTecnico = " & l_int_idReporte, "id", "id_catalogo, [id_catalogo.tempario] AS tempario, id_equipo, id_tercero", "1").Rows Select r("id_catalogo") & ":" & r("tempario") & ":" & r("id_equipo") & ":" & r("id_tercero")))
        ' La orden recibió su número y su encabezado.
        Assert.True(CInt(Datos.f_obj_valor("SELECT d.documento_numero FROM doc_documento d JOIN [doc_documento.ot] o ON o.id = d.id AND o.documento_numero = d.documento_numero WHERE d.id = @p0", l_obj_ot.a_int_id)) > 1001)
    End Sub

    <Fact>
    Public Sub SitioDetalleVisitaGeneraLaOtDeSusVisitasYLuegoLaMuestraBloqueada()
        ' Two visits on the same contract equipment item: 2 × 45000 and 1 × 95000.
        Dim l_obj_a As cnt_visitaFija = f_obj_visita(1, {2.0, 45000.0, 1})
        Dim l_obj_b As cnt_visitaFija = f_obj_visita(1, {1.0, 95000.0, 1})
        ' The parametro value lists both visit ids separated by a comma, so the detail control
        ' works on both visits at once.
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=1&control=cnt/pop_detalleVisita.ascx&parametro=" & l_obj_a.a_int_id & "," & l_obj_b.a_int_id)
        ' One click creates one order that both visits share.
        l_frm.s_pulsar("bti_agregarOT")
        Dim l_int_ot As Integer = New cnt_visitaFija(l_obj_a.a_int_id, 1).a_int_id_documento_ot
        Assert.True(l_int_ot > 0)
        Assert.Equal(l_int_ot, New cnt_visitaFija(l_obj_b.a_int_id, 1).a_int_id_documento_ot)
        ' The total adds both visits, 90000 + 95000 = 185000, and the order is already approved
        ' (1).
        Assert.Equal("185000|1", CStr(Datos.f_obj_valor("SELECT CONCAT(total, '|', aprobado) FROM doc_documento WHERE id = @p0", l_int_ot)))
        ' Con un reporte técnico de la orden, el detalle muestra el enlace, la impresión y el reporte, sin edición.
        Dim l_str_reporte As String = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(1, "1", "").f_str_crearReporteTecnico(New ArrayList({l_int_ot}), New ArrayList(), New ArrayList(), #3/2/2027#, 0, "", "", "", False, False, "", "", "", "", "")
        ' Reopens the detail with visit b alone; its order now has a report, so the form should
        ' show links only.
        Dim l_str_html As String = New Formulario("forms/cnt/cnt_contrato.aspx?id=1&control=cnt/pop_detalleVisita.ascx&parametro=" & l_obj_b.a_int_id).a_str_html
        Dim l_obj_ot As New doc_documento_ot(l_int_ot, -1)
        ' The link text is "OT-" followed by the order's own number, read back through the
        ' constructor.
        Assert.Contains("doc_documento_ot.aspx?id=" & l_int_ot & """>OT-" & l_obj_ot.a_int_documento_numero & "</a>", l_str_html)
        Assert.Contains("bti_formatoImpresion", l_str_html)
        Assert.Contains("ort_reporteTecnico.aspx?id=" & l_str_reporte.Split("|"c)(1) & """>REP-", l_str_html)
        ' With the report in place, the add-order, edit and accept controls are not rendered.
        Assert.DoesNotContain("ctl_componente$bti_agregarOT", l_str_html)
        Assert.DoesNotContain("ctl_componente$bti_editarVisita", l_str_html)
        Assert.DoesNotContain("ctl_componente$bti_aceptar", l_str_html)
    End Sub

    <Fact>
    Public Sub SitioTemparioPorHorasCreaLecturaOrdenReporteYTrazabilidad()
        ' Equipo propio con horómetro (modelo 6: temparios 3 y 4 por horas) y una lectura de 500 h.
        Dim l_int_equipo As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO equ_equipo (eid, equipo, [id_catalogo.equipo], id_tercero, id_sucursal, horometroActual) VALUES ('1', 'Montacargas de prueba', 6, 1, 1, 500)"))
        ' The returned value is used as the new equipment id. The 500-hour reading dated 1 June
        ' 2026 is the earlier reading that later hour-meter values are compared against.
        tablas.f_lng_ejecutar("INSERT INTO equ_trazabilidad (eid, fecha_ff, horometro, id_equipo) VALUES ('1', '2026-06-01', 500, @p0)", l_int_equipo)
        ' %23 is the URL-encoded '#', so the middle segment reaches the page as "3#01/07/2026":
        ' template 3 with a date.
        Dim l_str_ruta As String = "forms/cnt/cnt_contrato.aspx?id=1&control=cnt/pop_temparios.ascx&parametro=" & l_int_equipo & "|3%2301/07/2026|1"
        Dim l_frm As New Formulario(l_str_ruta)
        ' Un horómetro menor que la lectura anterior se rechaza con su mensaje y no crea nada.
        l_frm.s_fijar("ctl02$fec_ultimoHora$txt_fecha", "01/07/2026")
        ' 400 is below the earlier 500 reading, so the accept must fail.
        l_frm.s_fijar("ctl02$txt_horometro", "400")
        l_frm.s_pulsar("ctl_componente$bti_aceptar")
        Assert.Contains("El horómetro es menor que una lectura anterior", l_frm.a_str_html)
        ' The rejected attempt must create no work order for the equipment.
        Assert.Equal(0L, CLng(Datos.f_obj_valor("SELECT COUNT(*) FROM [doc_documento.ot] WHERE id_equipo = @p0", l_int_equipo)))
        l_frm.s_fijar("ctl02$txt_horometro", "600")
        ' 600 is above 500, so this accept must create the reading, the order and the report.
        l_frm.s_pulsar("ctl_componente$bti_aceptar")
        Dim l_drw_traza As DataRow = tablas.f_dtt_ejecutarcomando("SELECT t.id_documento, t.id_reporteTecnico, o.documento_numero, e.horometroActual FROM equ_trazabilidad t JOIN [doc_documento.ot] o ON o.id = t.id_documento JOIN equ_equipo e ON e.id = t.id_equipo WHERE t.id_equipo = @p0 AND t.horometro = 600", l_int_equipo).Rows(0)
        Assert.True(CInt(l_drw_traza("id_reporteTecnico")) > 0)
        ' The equipment's current hour meter is raised to the new reading, 600.
        Assert.Equal(600.0, CDbl(l_drw_traza("horometroActual")))
        ' Exactly one schedule row links this report, this order, template 3 and catalog item 4.
        Assert.Equal(1L, CLng(Datos.f_obj_valor("SELECT COUNT(*) FROM ort_programacion WHERE id_reporteTecnico = @p0 AND [id_documento.ot] = @p1 AND [id_catalogo.tempario] = 3 AND id_catalogo = 4", l_drw_traza("id_reporteTecnico"), l_drw_traza("id_documento"))))
        ' Abierto de nuevo, la fila muestra su última OT.
        Assert.Contains(">OT - " & CStr(l_drw_traza("documento_numero")) & " (600 h)</span>", New Formulario(l_str_ruta.Replace("3%2301/07/2026", "")).a_str_html)
    End Sub

End Class
