Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' La capa de datos contra MariaDB: las formas de SQL que usan los controles y las reglas de las entidades.
''' </summary>
Public Class PruebasDatos

    ''' <summary>
    ''' xUnit creates a new instance of the class for every fact, so Datos.s_preparar runs again
    ''' before each test and no test relies on another having run first.
    ''' </summary>
    Public Sub New()
        Datos.s_preparar()
    End Sub

    <Fact>
    Public Sub GroupByDentroDelFiltroCuentaEquiposPorSucursal()
        ' The filter closes a parenthesis early and appends a group by, so each returned row is
        ' one branch of contract 1, with its count of equipment aliased as cantidad and its branch
        ' aliased as id_sucursal, ordered by the branch.
        Dim l_dtt As DataTable = cnt_contratoEquipo.f_dttcnt_contratoEquipos("id_contrato=1) group by (equ_equipo_id_sucursal", "equ_equipo_id_sucursal", "count(id_equipo) as cantidad,equ_equipo_id_sucursal as id_sucursal", "1")
        ' Each row becomes "branch:count", so the expected array reads as branch 1 with two
        ' equipment items and branches 2 and 3 with one each, in that order.
        Assert.Equal({"1:2", "2:1", "3:1"}, (From r As DataRow In l_dtt.Rows Select r("id_sucursal") & ":" & r("cantidad")).ToArray())
    End Sub

    <Fact>
    Public Sub ColumnaOtDeTemparios()
        ' For templates 1 and 3, the subquery takes the latest work order of equipment 1 that has
        ' a technical report, joined as "id|prefix - number|hour meter|date". ISNULL turns "no
        ' such order" into "|||", which keeps four fields, so splitting on '|' still works.
        Dim l_dtt As DataTable = cat_catalogo_tempario.f_dttcat_catalogo_temparios("id in (1,3)", "id", "id,cast (0 as smalldatetime)  as fechaman, " &
            "ISNULL((select top 1 concat(ot.id, '|', ot.doc_documento_ot_prefijo, ' - ', ot.doc_documento_ot_documento_numero, '|', trz.horometro, '|', cast (trz.fecha_ff as smalldatetime)) ot " &
            "from [doc_documento_catalogo.tempario] DT inner join [view_doc_documento_ot] ot on ot.id = DT.id_documento and ot.active = DT.active " &
            "inner join equ_trazabilidad trz on ot.id = trz.id_documento and ot.id_equipo = trz.id_equipo and trz.active = ot.active " &
            "where [id_catalogo.tempario] = view_cat_catalogo_tempario.id and ot.id_equipo = 1 and trz.id_reporteTecnico > 0 order by trz.fecha_ff desc),'|||') ot", "1")
        Assert.Equal("|||", l_dtt.Rows(0)("ot"))
        ' Only the first three fields are compared (order id 1, "OT - 1001", 1420 hours); the
        ' fourth is the date of that reading.
        Assert.Equal({"1", "OT - 1001", "1420"}, CStr(l_dtt.Rows(1)("ot")).Split("|"c).Take(3).ToArray())
        ' The test expects cast(0 as smalldatetime) to read back as 1 January 1900, the same value
        ' the entities use when they have no date.
        Assert.Equal(#1/1/1900#, CDate(l_dtt.Rows(1)("fechaman")))
    End Sub

    <Fact>
    Public Sub VisitasConFechasYFuncionesSql()
        ' Style 103 reads the dates as day/month/year, so the window runs from 1 September to 31
        ' December 2026. Visits with no order number (0) get an empty number and an empty order
        ' hour meter instead of calling dbo.f_horometroservicio.
        Dim l_dtt As DataTable = cnt_visitaFija.f_dttcnt_visitaFijas("cnt_contratoEquipo_id_contrato=1 and 1=1 and [fecha_ff] >= convert(smalldatetime, '01/09/2026',103) and [fecha_ff] <= convert(smalldatetime, '31/12/2026',103)", "fecha_ff",
            "id,case when doc_documento_ot_documento_numero=0 then '' else CONVERT (VARCHAR(50), doc_documento_ot_documento_numero,128) end as doc_documento_documento_numero,dbo.f_horometrovisita(id) as horometro,case when doc_documento_ot_documento_numero=0 then '' else dbo.f_horometroservicio([id_documento.ot]) end as horometroOT", "1")
        ' The ids are not ascending because rows are sorted by fecha_ff: visit 8 falls before
        ' visit 7 in that window.
        Assert.Equal({2, 5, 8, 7}, (From r As DataRow In l_dtt.Rows Select CInt(r("id"))).ToArray())
        Assert.Equal("1001", CStr(l_dtt.Rows(0)("doc_documento_documento_numero")))
        Assert.Equal(1420, CDbl(l_dtt.Rows(0)("horometroOT")))
        Assert.Equal(1400, CDbl(l_dtt.Rows(0)("horometro")))
    End Sub

    <Fact>
    Public Sub FiltroDeZonaIncluyeSubzonasYNumeroPegadoAAnd()
        ' "1=1and" has no space before and, and the zone clause keeps zone 1 plus every zone whose
        ' code contains zone 1's code. Contract rows 1, 2 and 3 all pass.
        Dim l_dtt As DataTable = cnt_contratoEquipo.f_dttcnt_contratoEquipos("active =1 and id_contrato=1 and 1=1and ( [equ_equipo_id_zona] =1 or [equ_equipo_id_zona] in ( select id from gen_zona where  zona_codigo like '%'+(select top 1 zona_codigo from gen_zona where id=1  ) +'%' ))", "id", "id", "1")
        Assert.Equal({1, 2, 3}, (From r As DataRow In l_dtt.Rows Select CInt(r("id"))).ToArray())
        ' The same glued "1and" also works in a raw command: contract 1 with equipment 4 gives
        ' exactly one row.
        Assert.Equal(1, tablas.f_dtt_ejecutarcomando("select * from cnt_contratoEquipo where id_contrato=1and id_equipo=4 ").Rows.Count)
    End Sub

    <Fact>
    Public Sub InsertarActualizarYDesactivarPersisten()
        Dim l_obj_pago As New cnt_pagosContrato(1)
        l_obj_pago.a_int_id_contrato = 99
        l_obj_pago.a_str_pagosContrato = "Pago de prueba"
        l_obj_pago.a_dbl_valor = 1234.5
        ' An empty string means success, and the insert fills a_int_id with the new key, which the
        ' later calls use.
        Assert.Equal("", l_obj_pago.f_strInsertar("", "1", Nothing))
        Assert.True(l_obj_pago.a_int_id > 0)
        l_obj_pago.a_dbl_valor = 99
        Assert.Equal("", l_obj_pago.f_strActualizar())
        ' The two-argument constructor reloads the row from the database, so 99.0 proves the
        ' update was stored and not just kept in memory.
        Assert.Equal(99.0, New cnt_pagosContrato(l_obj_pago.a_int_id, 1).a_dbl_valor)
        ' CStr(False) passed as the active value deactivates the row by id, and the direct query
        ' then reads active as False.
        Assert.Equal("", cnt_pagosContrato.f_strActivarXID(CStr(l_obj_pago.a_int_id), CStr(False), 1, Nothing))
        Assert.Equal(False, f_obj_valor("SELECT active FROM cnt_pagosContrato WHERE id = @p0", l_obj_pago.a_int_id))
    End Sub

    <Fact>
    Public Sub IdDesconocidoDejaValoresPorDefectoYUnErrorVuelveComoTexto()
        ' Id 987654 matches no row, so loading leaves the defaults: id 0, date 1/1/1900 and an
        ' empty string.
        Dim l_obj_contrato As New cnt_contrato(987654, -1)
        Assert.Equal(0, l_obj_contrato.a_int_id)
        Assert.Equal(#1/1/1900#, l_obj_contrato.a_dat_fechaFin_ff)
        Assert.Equal("", l_obj_contrato.a_str_subtipoDocumento_aux)
        Dim l_obj_visita As New cnt_visitaFija(1)
        l_obj_visita.a_str_visitaFija = Nothing
        ' A Nothing name makes the insert fail, and the failure comes back as non-empty text
        ' instead of an exception.
        Assert.NotEqual("", l_obj_visita.f_strInsertar("", "1", Nothing))
    End Sub

End Class
