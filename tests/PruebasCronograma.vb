Imports Xunit
Imports capadatos.samm_datos
Imports samm_logica

''' <summary>
''' Reglas del cronograma de visitas: periodo, generación, corrimiento, ajustes y renovación. Cada prueba usa
''' su propio contrato.
''' </summary>
Public Class PruebasCronograma

    Public Sub New()
        Datos.s_preparar()
    End Sub

    ''' <summary>
    ''' Runs the insert and returns the converted result, which the tests use as the new row's id.
    ''' </summary>
    Private Shared Function f_int_insertar(ByVal p_str_sql As String, ByVal ParamArray p_obj_valores As Object()) As Integer
        Return CInt(tablas.f_lng_ejecutar(p_str_sql, p_obj_valores))
    End Function

    ''' <summary>
    ''' Contrato (subtipo de OT 3) con un equipo (horómetro 1000 leído al inicio) afiliado a una estrategia
    ''' {porTrabajo, incluirMenores, frecuencia, cadaN, dia, aproximarA, estrategia}: {contrato, estrategia, equipo del contrato, equipo}.
    ''' </summary>
    Private Shared Function f_intV_afiliacion(ByVal p_objV_estrategia As Object(), Optional ByVal p_bol_horometro As Boolean = False, Optional ByVal p_dat_inicio As Date = #1/1/2027#, Optional ByVal p_dat_fin As Date = #6/30/2027#) As Integer()
        ' Subtype 3 is what lets f_bol_validarCrear_OT pass later. The default dates span the
        ' first half of the year the tests assert.
        Dim l_int_contrato As Integer = f_int_insertar("INSERT INTO cnt_contrato (eid, contrato, fechaInicio_ff, fechaFin_ff, id_subtipoDocumento) VALUES ('1', 'Prueba de cronograma', @p0, @p1, 3)", p_dat_inicio, p_dat_fin)
        ' The flag picks catalog 6 or 7. In these tests only catalog 6 yields hour-based visits,
        ' while catalog 7 makes an hours-only tempario fail. The horometer reads 1000 at the start
        ' date.
        Dim l_int_equipo As Integer = f_int_insertar("INSERT INTO equ_equipo (eid, equipo, [id_catalogo.equipo], horometroActual, ultimaLectura_fh) VALUES ('1', 'Equipo de prueba', @p0, 1000, @p1)", If(p_bol_horometro, 6, 7), p_dat_inicio)
        ' The seven strategy values bind to @p0–@p6 in the documented order, followed by the
        ' contract id and start date at @p7 and @p8.
        Dim l_int_detalle As Integer = f_int_insertar("INSERT INTO cnt_contratoDetalleVisita (eid, porTrabajo, incluirMenores, frecuencia, cadaN, dia, aproximarA, estrategia, id_contrato, fecha_ff) VALUES ('1', @p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)", p_objV_estrategia.Concat({l_int_contrato, p_dat_inicio}).ToArray())
        Dim l_int_ce As Integer = f_int_insertar("INSERT INTO cnt_contratoEquipo (eid, id_contrato, id_equipo, id_contratoDetalleVisita, promedio, fecha_ff) VALUES ('1', @p0, @p1, @p2, 10, @p3)", l_int_contrato, l_int_equipo, l_int_detalle, p_dat_inicio)
        ' Index 0 is the contract, 1 the visit detail, 2 the contract equipment and 3 the
        ' equipment. Visits are read back through index 2.
        Return {l_int_contrato, l_int_detalle, l_int_ce, l_int_equipo}
    End Function

    ''' <summary>
    ''' Genera como la afiliación (promedio 10) con los temparios {id, periodoDias, periodoHoras, esCiclico, incluirMenores, ultimo}.
    ''' </summary>
    Private Shared Function f_str_generar(ByVal p_intV_afiliacion As Integer(), ByVal ParamArray p_objV_temparios As Object()()) As String
        Dim l_dtt_equipos As New DataTable
        l_dtt_equipos.Columns.Add("promedio", GetType(Double))
        l_dtt_equipos.Columns.Add("id_equipo", GetType(Integer))
        ' One equipment row with an average of 10 hours per day.
        l_dtt_equipos.Rows.Add(10, p_intV_afiliacion(3))
        Dim l_dtt_temparios As New DataTable
        For Each l_str_columna As String In {"id", "id_equipo", "periodoDias", "periodoHoras", "esCiclico", "modoAjuste", "incluirMenores", "ultimo"}
            l_dtt_temparios.Columns.Add(l_str_columna)
        Next
        For Each l_objV As Object() In p_objV_temparios
            ' modoAjuste is 0 for every tempario; the other values come from the caller's array by
            ' position.
            l_dtt_temparios.Rows.Add(l_objV(0), p_intV_afiliacion(3), l_objV(1), l_objV(2), l_objV(3), 0, l_objV(4), l_objV(5))
        Next
        ' Returns an empty string on success and a message such as temparioSinPeriodo otherwise.
        ' The visits it creates are read back with f_str_visitas.
        Return New Contrato().f_str_generarVisitas(New cnt_contratoDetalleVisita(p_intV_afiliacion(1), 1), 0, l_dtt_equipos, l_dtt_temparios, True, -1, Date.MinValue, "1", "1", "", False, 1, 0, False)
    End Function

    ''' <summary>
    ''' Una columna de las visitas vigentes del equipo del contrato por fecha (las de un tempario si no es -1), separada por comas.
    ''' </summary>
    Private Shared Function f_str_visitas(ByVal p_int_ce As Integer, Optional ByVal p_int_tempario As Integer = -1, Optional ByVal p_str_columna As String = "DATE_FORMAT(fecha_ff, '%m-%d')") As String
        ' The column expression goes into the SQL as is, so tests can read dates, flags or
        ' horometers. @p1 = -1 turns off the tempario filter, and ordering by id breaks ties
        ' between visits on the same date.
        Return String.Join(",", From r As DataRow In tablas.f_dtt_ejecutarcomando("SELECT " & p_str_columna & " FROM cnt_visitaFija WHERE active = 1 AND id_contratoEquipo = @p0 AND (@p1 = -1 OR [id_catalogo.tempario] = @p1) ORDER BY fecha_ff, id", p_int_ce, p_int_tempario).Rows Select CStr(r(0)))
    End Function

    Private Shared Function f_int_visita(ByVal p_int_ce As Integer, ByVal p_int_detalle As Integer, ByVal p_int_tempario As Integer, ByVal p_dat_fecha As Date, Optional ByVal p_dbl_horometro As Double = 0, Optional ByVal p_int_ot As Integer = 0) As Integer
        ' Visits inserted here are flagged por trabajo. Detail 0 ties a visit to no strategy
        ' detail, and a non-zero ot marks it as having a work order.
        Return f_int_insertar("INSERT INTO cnt_visitaFija (eid, visitaFija, esPorTrabajo, fecha_ff, horometro, id_contratoEquipo, id_contratoDetalleVisita, [id_catalogo.tempario], [id_documento.ot]) VALUES ('1', 'Visita de prueba', 1, @p0, @p1, @p2, @p3, @p4, @p5)", p_dat_fecha, p_dbl_horometro, p_int_ce, p_int_detalle, p_int_tempario, p_int_ot)
    End Function

    <Fact>
    Public Sub RigeElMenorPeriodoEntreDiasYHorasSobreElPromedio()
        Dim l_str_motivo As String = ""
        ' By hours, 250 / 8 per day = 31.25 days, which is less than 90, so the reason is
        ' periodohoras.
        Assert.Equal(31.25, Contrato.f_dbl_calcularPeriodo(True, 90, 250, 8, l_str_motivo))
        Assert.Equal("periodohoras", l_str_motivo)
        ' 30 days is less than 31.25, so the days period applies.
        Assert.Equal(30.0, Contrato.f_dbl_calcularPeriodo(True, 30, 250, 8, l_str_motivo))
        Assert.Equal("periodoDias", l_str_motivo)
        ' With False the hours are ignored and the 90 days apply.
        Assert.Equal(90.0, Contrato.f_dbl_calcularPeriodo(False, 90, 250, 8, l_str_motivo))
        Assert.Equal("periodoDias", l_str_motivo)
        ' With no days and no average, the result is 0 with an empty reason.
        Assert.Equal(0.0, Contrato.f_dbl_calcularPeriodo(True, 0, 250, DBNull.Value, l_str_motivo))
        Assert.Equal("", l_str_motivo)
    End Sub

    <Fact>
    Public Sub SemanalCadaNSemanasElDiaDadoConElTempariodeMenorPeriodo()
        ' Weekly (frecuencia 1), every 2 weeks, on day 2, which the results show as Monday.
        Dim l_intV As Integer() = f_intV_afiliacion({0, 0, 1, 2, 2, 0, 0})
        Assert.Equal("", f_str_generar(l_intV, {2, 90, 0, True, True, DBNull.Value}, {1, 30, 0, True, False, DBNull.Value}))
        ' From the first Monday, 01-04, every 14 days. The next date, 07-05, would pass the 06-30
        ' end, so there are 13 visits.
        Assert.Equal("01-04,01-18,02-01,02-15,03-01,03-15,03-29,04-12,04-26,05-10,05-24,06-07,06-21", f_str_visitas(l_intV(2), 1))
        ' Periodic generation stores every visit as not por trabajo.
        Assert.Equal("False", f_str_visitas(l_intV(2), 1, "esPorTrabajo").Split(","c).Distinct().Single())
    End Sub

    <Fact>
    Public Sub MensualPorNumeroDeDiaYPorEnesimoOUltimoDiaDeLaSemana()
        ' All three are monthly (frecuencia 2): day 31 with no strategy, the second Tuesday every
        ' 2 months, and the last Friday of each month.
        Dim l_intV_numero As Integer() = f_intV_afiliacion({0, 0, 2, 1, 31, 0, 0})
        Dim l_intV_segundoMartes As Integer() = f_intV_afiliacion({0, 0, 2, 2, 3, 0, 2})
        Dim l_intV_ultimoViernes As Integer() = f_intV_afiliacion({0, 0, 2, 1, 6, 0, 5})
        For Each l_intV As Integer() In {l_intV_numero, l_intV_segundoMartes, l_intV_ultimoViernes}
            Assert.Equal("", f_str_generar(l_intV))
        Next
        ' Day 31 clamps to the last day of shorter months.
        Assert.Equal("01-31,02-28,03-31,04-30,05-31,06-30", f_str_visitas(l_intV_numero(2)))
        Assert.Equal("01-12,03-09,05-11", f_str_visitas(l_intV_segundoMartes(2)))
        Assert.Equal("01-29,02-26,03-26,04-30,05-28,06-25", f_str_visitas(l_intV_ultimoViernes(2)))
        ' Without temparios, the visits carry tempario 0 and the name Visita periódica.
        Assert.StartsWith("Visita periódica,", f_str_visitas(l_intV_numero(2), 0, "visitaFija"))
    End Sub

    <Fact>
    Public Sub PorTrabajoCiclicoOUnaVezConLosMenoresSombreadosHastaElFin()
        Dim l_intV As Integer() = f_intV_afiliacion({1, 1, 0, 0, 0, 0, 0})
        Assert.Equal("", f_str_generar(l_intV, {2, 90, 0, True, True, #12/2/2026#}, {1, 30, 0, True, False, #12/2/2026#}, {5, 365, 0, False, False, #3/1/2026#}))
        ' Tempario 1 runs every 30 days from 12/02, giving 01-01, 01-31, 03-02, 04-01, 05-01,
        ' 05-31 and 06-30. The 90-day tempario 2, which includes minors, falls on 03-02 and 05-31
        ' and takes those two slots.
        Assert.Equal("01-01,01-31,04-01,05-01,06-30", f_str_visitas(l_intV(2), 1))
        Assert.Equal("03-02,05-31", f_str_visitas(l_intV(2), 2))
        ' The non-cyclic tempario yields a single visit, 365 days after its last one, with no
        ' repeat.
        Assert.Equal("03-01", f_str_visitas(l_intV(2), 5))
    End Sub

    <Fact>
    Public Sub PorTrabajoEnHorasConHorometroEstimadoYSinPromedioSeRechaza()
        Dim l_intV As Integer() = f_intV_afiliacion({1, 0, 0, 0, 0, 0, 0}, True)
        ' 250 hours at 10 per day is 25 days. The first visit is 01-26 at horometer 1250, then one
        ' every 25 days and 250 hours up to 06-25; the next, 07-20, passes the end.
        Assert.Equal("", f_str_generar(l_intV, {3, 0, 250, True, False, DBNull.Value}))
        Assert.Equal("01-26,02-20,03-17,04-11,05-06,05-31,06-25", f_str_visitas(l_intV(2)))
        Assert.Equal("1250,1500,1750,2000,2250,2500,2750", f_str_visitas(l_intV(2), -1, "CAST(horometro AS CHAR)"))
        Dim l_intV_sinHorometro As Integer() = f_intV_afiliacion({1, 0, 0, 0, 0, 0, 0})
        ' The catalog-7 equipment gets no period for an hours-only tempario, and no visit is
        ' created.
        Assert.Equal("temparioSinPeriodo", f_str_generar(l_intV_sinHorometro, {3, 0, 250, True, False, DBNull.Value}))
        Assert.Equal("", f_str_visitas(l_intV_sinHorometro(2)))
    End Sub

    <Fact>
    Public Sub AproximaLaVisitaPorTrabajoALaPeriodicaCercana()
        ' Por trabajo combined with a weekly Monday plan and aproximarA 3.
        Dim l_intV As Integer() = f_intV_afiliacion({1, 0, 1, 1, 2, 3, 0})
        Assert.Equal("", f_str_generar(l_intV, {1, 30, 0, True, False, #12/2/2026#}))
        ' 01-01 → lunes 01-04 (3 días), 04-01 → 03-29 (3 antes, no 4 después), 05-31 ya es lunes
        Dim l_str_porTrabajo As String = String.Join(",", From s In f_str_visitas(l_intV(2), 1, "CONCAT(DATE_FORMAT(fecha_ff, '%m-%d'), esPorTrabajo)").Split(","c) Where s.EndsWith("1") Select s.Substring(0, 5))
        ' The due dates 01-31, 03-02, 05-01 and 06-30 move by 1, 1, 2 and 2 days respectively to
        ' the nearest Monday.
        Assert.Equal("01-04,02-01,03-01,03-29,05-03,05-31,06-28", l_str_porTrabajo)
    End Sub

    <Fact>
    Public Sub CorrimientoDeLaVisitaSolaYConLasSiguientesSinOT()
        Dim l_intV As Integer() = f_intV_afiliacion({0, 0, 2, 1, 1, 0, 0})
        ' Monthly on day 1, from 01-01 to 06-01.
        Assert.Equal("", f_str_generar(l_intV))
        Dim l_int_febrero As Integer = CInt(Datos.f_obj_valor("SELECT id FROM cnt_visitaFija WHERE id_contratoEquipo = @p0 AND fecha_ff = '2027-02-01'", l_intV(2)))
        ' March gets a work order, so shifting the following visits must leave it in place.
        tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET [id_documento.ot] = 1 WHERE id_contratoEquipo = @p0 AND fecha_ff = '2027-03-01'", l_intV(2))

        ' With False as the second argument, only this visit moves.
        Assert.Equal("", Contrato.f_str_ejecutarCorrimiento(True, False, l_int_febrero, 1, #2/5/2027#, "", "1"))
        Assert.Equal("01-01,02-05,03-01,04-01,05-01,06-01", f_str_visitas(l_intV(2)))
        ' With True, the visit moves from 02-05 to 02-15, ten days, and the following visits
        ' without an OT move the same ten days. March stays on 03-01.
        Assert.Equal("", Contrato.f_str_ejecutarCorrimiento(True, True, l_int_febrero, 1, #2/15/2027#, "", "1"))
        Assert.Equal("01-01,02-15,03-01,04-11,05-11,06-11", f_str_visitas(l_intV(2)))
        ' Shift records are joined to their visits to restrict them to this equipment, and only
        ' those whose original date was a 1st are counted.
        Assert.Equal(3L, CLng(Datos.f_obj_valor("SELECT COUNT(*) FROM cnt_corrimientoVisitaFija c INNER JOIN cnt_visitaFija v ON v.id = c.id_visitaFija WHERE v.id_contratoEquipo = @p0 AND DAY(c.fechaOriginal_ff) = 1", l_intV(2))))
        Dim l_int_conOT As Integer = CInt(Datos.f_obj_valor("SELECT id FROM cnt_visitaFija WHERE id_contratoEquipo = @p0 AND [id_documento.ot] = 1", l_intV(2)))
        ' Shifting a visit that has a work order returns a message.
        Assert.NotEqual("", Contrato.f_str_ejecutarCorrimiento(True, False, l_int_conOT, 1, #3/8/2027#, "", "1"))
    End Sub

    <Fact>
    Public Sub CrearOTPideSubtipoEnElContratoYVisitaSinOT()
        Dim l_intV As Integer() = f_intV_afiliacion({0, 0, 2, 1, 1, 0, 0})
        Dim l_int_visita As Integer = f_int_visita(l_intV(2), 0, 1, #2/1/2027#)
        ' True for a visit without an OT on a contract that has a subtype.
        Assert.True(Contrato.f_bol_validarCrear_OT(New cnt_visitaFija(l_int_visita, 1)))
        ' False once the visit already has OT 1.
        Assert.False(Contrato.f_bol_validarCrear_OT(New cnt_visitaFija(f_int_visita(l_intV(2), 0, 1, #2/1/2027#, 0, 1), 1)))
        tablas.f_lng_ejecutar("UPDATE cnt_contrato SET id_subtipoDocumento = 0 WHERE id = @p0", l_intV(0))
        ' False again after the contract's subtype is cleared to 0.
        Assert.False(Contrato.f_bol_validarCrear_OT(New cnt_visitaFija(l_int_visita, 1)))
    End Sub

    <Fact>
    Public Sub AjustePorLecturaRedataLasVisitasPorTrabajoDesdeLaNuevaLectura()
        Dim l_intV As Integer() = f_intV_afiliacion({1, 0, 0, 0, 0, 0, 0}, True)
        ' The adjusted visit is the 1250-hour one. The others are a later 250-hour visit, a 30-day
        ' tempario, a visit with no detail and one far past the end.
        Dim l_int_visita As Integer = f_int_visita(l_intV(2), l_intV(1), 3, #1/26/2027#, 1250)
        f_int_visita(l_intV(2), l_intV(1), 3, #2/20/2027#, 1500)
        f_int_visita(l_intV(2), l_intV(1), 1, #2/1/2027#, 1310)
        f_int_visita(l_intV(2), 0, 3, #2/10/2027#, 1400)
        f_int_visita(l_intV(2), l_intV(1), 3, #6/20/2027#, 5000)
        ' A new reading of 1100 on 01-10 at 20 hours per day.
        Contrato.s_ajustarCronograma(l_int_visita, 1, #1/10/2027#, 20, 1100, False, "", "1", "1", "1")
        ' 250 h: la lectura llega a su horómetro a 20 h/día; 30 días: misma fecha, horómetro estimado; manual: igual; pasada del fin: desactivada
        Assert.Equal("01-17 1250,01-30 1500,02-01 1540,02-10 1400", f_str_visitas(l_intV(2), -1, "CONCAT(DATE_FORMAT(fecha_ff, '%m-%d'), ' ', horometro)"))
        ' The new daily average is stored on the contract equipment.
        Assert.Equal(20.0, New cnt_contratoEquipo(l_intV(2), 1).a_dbl_promedio)
    End Sub

    <Fact>
    Public Sub AjustePorFechaRegeneraLasVisitasFuturasSinOTDesdeLaUltimaQueQueda()
        Dim l_dat_hoy As Date = Date.Today
        ' Dates are relative to today, so the split between past and future visits does not depend
        ' on the run date.
        Dim l_intV As Integer() = f_intV_afiliacion({1, 0, 0, 0, 0, 0, 0}, False, l_dat_hoy.AddDays(-60), l_dat_hoy.AddDays(100))
        For Each l_int_dias As Integer In {-10, 5, 35}
            f_int_visita(l_intV(2), l_intV(1), 1, l_dat_hoy.AddDays(l_int_dias))
        Next
        ' A visit with no detail at +7.
        f_int_visita(l_intV(2), 0, 1, l_dat_hoy.AddDays(7))
        Contrato.s_ajustarCronograma(New cnt_contratoEquipo(l_intV(2), 1), 1, False, -1, "", "1", "1", "1")
        ' −10 is past and +7 has no detail, so both stay. +5 and +35 are replaced by 30-day steps
        ' from −10 (+20, +50, +80), while +110 would pass the +100 end.
        Dim l_str_esperado As String = String.Join(",", From d In {-10, 7, 20, 50, 80} Select l_dat_hoy.AddDays(d).ToString("yyyy-MM-dd"))
        Assert.Equal(l_str_esperado, f_str_visitas(l_intV(2), -1, "DATE_FORMAT(fecha_ff, '%Y-%m-%d')"))
    End Sub

    <Fact>
    Public Sub RenovacionAlargaHastaElNuevoFinYAcortaQuitandoLasSinOT()
        ' Monthly on day 15 for a contract that ends on 03-31.
        Dim l_intV As Integer() = f_intV_afiliacion({0, 0, 2, 1, 15, 0, 0}, False, #1/1/2027#, #3/31/2027#)
        Assert.Equal("", f_str_generar(l_intV))
        Dim l_obj_contrato As New cnt_contrato(l_intV(0), 1)
        l_obj_contrato.a_dat_fechaFin_ff = #6/30/2027#
        l_obj_contrato.f_strActualizar()
        ' After the end is extended to 06-30, the adjustment adds 04-15, 05-15 and 06-15.
        Contrato.s_ajustarCronogramaXContrato(l_obj_contrato, False, 1, "1", "1", "1", "", 1)
        Assert.Equal("01-15,02-15,03-15,04-15,05-15,06-15", f_str_visitas(l_intV(2)))

        tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET [id_documento.ot] = 1 WHERE id_contratoEquipo = @p0 AND fecha_ff = '2027-02-15'", l_intV(2))
        f_int_visita(l_intV(2), 0, 1, #4/1/2027#)
        ' With the OT on 02-15, the check is true for 02-01 and false for 02-20.
        Assert.True(New Contrato().f_bol_otsContrato(l_intV(0), #2/1/2027#, "1"))
        Assert.False(New Contrato().f_bol_otsContrato(l_intV(0), #2/20/2027#, "1"))
        l_obj_contrato.a_dat_fechaFin_ff = #2/20/2027#
        l_obj_contrato.f_strActualizar()
        ' Shortening the end to 02-20 removes 03-15 onward, which have no OT. 02-15 has an OT, and
        ' the visit with no detail on 04-01 also stays.
        Contrato.s_ajustarCronogramaXContrato(l_obj_contrato, False, 0, "1", "1", "1", "", 1)
        Assert.Equal("01-15,02-15,04-01", f_str_visitas(l_intV(2)))
    End Sub

End Class
