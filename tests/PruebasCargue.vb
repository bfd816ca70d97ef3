Imports System.Data
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports capadatos.samm_datos
Imports Xunit

''' <summary>
''' Cargue de visitas periódicas desde una hoja de cálculo: la página y las reglas de la proyección.
''' </summary>
Public Class PruebasCargue

    ''' <summary>
    ''' Column headers as the spreadsheet carries them. They are in the same order as
    ''' m_str_normalizados, so position i names the same field in both arrays and in every row built
    ''' by f_str_fila.
    ''' </summary>
    Private Shared ReadOnly m_str_encabezados As String() = {"Plan", "Oficina", "Rutina", "Fecha inicial", "Tipo Periodo", "Periodo", "Dia", "Estrategia", "Día Habil", "Proveedor"}
    ''' <summary>
    ''' The same ten fields under the names used by the direct calls to
    ''' f_str_proyectarVisitasPeriodicas, where the tests skip the spreadsheet.
    ''' </summary>
    Private Shared ReadOnly m_str_normalizados As String() = {"NumeroContrato", "SerialEquipo", "CodigoInventarioCatalogo", "FechaInicial", "TipoPeriodo", "Periodo", "Dia", "Estrategia", "DiaHabil", "NitTercero"}
    ''' <summary>
    ''' Set by the constructor. xUnit builds a new instance for each test, so every test gets its
    ''' own contract, equipment and link row.
    ''' </summary>
    Private m_str_numero As String, m_str_serial As String, m_int_idContratoEquipo As Integer

    ''' <summary>
    ''' Contrato propio (2026-01-01 a 2026-06-30) con un equipo nuevo.
    ''' </summary>
    Public Sub New()
        Datos.s_preparar()
        ' Eight hex characters of a new GUID keep the contract number and serial distinct between
        ' tests. Lookups by number or serial therefore find only this test's rows.
        m_str_numero = "CNT-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        m_str_serial = "SER-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The returned value is taken as the new row's id and feeds the link insert below. The
        ' contract ends on 30/06, which is the limit the projection tests run into.
        Dim l_int_contrato As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contrato (eid, contrato, numero, fechaInicio_ff, fechaFin_ff) VALUES ('1', 'Prueba de cargue', @p0, '2026-01-01', '2026-06-30')", m_str_numero))
        Dim l_int_equipo As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO equ_equipo (eid, equipo, equipo_serial) VALUES ('1', 'Equipo de cargue', @p0)", m_str_serial))
        ' The visit queries filter by this link id, so they see only the visits created for this
        ' test's equipment.
        m_int_idContratoEquipo = CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contratoEquipo (eid, id_contrato, id_equipo) VALUES ('1', @p0, @p1)", l_int_contrato, l_int_equipo))
    End Sub

    ''' <summary>
    ''' Fila de la hoja: número de contrato, serial y proveedor de la prueba, y los valores dados.
    ''' </summary>
    Private Function f_str_fila(ByVal p_str_codigo As String, ByVal p_str_fecha As String, ByVal p_str_tipo As String, ByVal p_str_periodo As String, ByVal p_str_dia As String, ByVal p_str_estrategia As String, ByVal p_str_habil As String) As String()
        ' Values are in header order: contract number, serial, tempario code, start date, period
        ' type, period, day, strategy, business-day flag and provider NIT. Each call returns a new
        ' array, so callers may overwrite single cells to build failing rows.
        Return {m_str_numero, m_str_serial, p_str_codigo, p_str_fecha, p_str_tipo, p_str_periodo, p_str_dia, p_str_estrategia, p_str_habil, "800987654-3"}
    End Function

    ''' <summary>
    ''' Tabla con las columnas y filas dadas.
    ''' </summary>
    Private Shared Function f_dtt_hoja(ByVal p_str_columnas As String(), ByVal ParamArray p_str_filas As String()()) As DataTable
        ' Every column is untyped text (String by default). When no rows are passed, the table
        ' holds only the headers.
        Dim l_dtt_hoja As New DataTable()
        For Each l_str_columna As String In p_str_columnas
            l_dtt_hoja.Columns.Add(l_str_columna)
        Next
        For Each l_str_fila As String() In p_str_filas
            ' Each string array fills one row by position. A row of Nothing values, as built with
            ' New String(9) {}, leaves every cell empty.
            l_dtt_hoja.Rows.Add(l_str_fila)
        Next
        Return l_dtt_hoja
    End Function

    ''' <summary>
    ''' Fechas de las visitas activas del equipo de la prueba con el tempario dado.
    ''' </summary>
    Private Function f_str_visitas(ByVal p_int_idTempario As Integer) As String
        ' Dates come out as dd/MM, in date order and joined by spaces. An empty string means there
        ' is no active visit with that tempario.
        Return String.Join(" ", From r As DataRow In tablas.f_dtt_ejecutarcomando("SELECT fecha_ff FROM cnt_visitaFija WHERE active = 1 AND id_contratoEquipo = @p0 AND [id_catalogo.tempario] = @p1 ORDER BY fecha_ff", m_int_idContratoEquipo, p_int_idTempario).Rows Select CDate(r(0)).ToString("dd/MM"))
    End Function

    ''' <summary>
    ''' Hoja .xlsx mínima (partes XML en un zip) con una hoja del nombre dado; los números van como
    ''' números y lo demás como texto.
    ''' </summary>
    Private Shared Function f_byt_xlsx(ByVal p_str_hoja As String, ByVal ParamArray p_str_filas As String()()) As Byte()
        ' Namespaces for the SpreadsheetML parts and the package relationships, referenced by the
        ' workbook and both .rels parts.
        Const c_str_ns As String = "xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"""
        Const c_str_rel As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        Dim l_str_filas As New StringBuilder()
        For l_int_f As Integer = 0 To p_str_filas.Length - 1
            l_str_filas.Append("<row>")
            For l_int_c As Integer = 0 To p_str_filas(l_int_f).Length - 1
                ' Escaping keeps &, < and quotes inside a value from breaking the sheet XML.
                Dim l_str_valor As String = Security.SecurityElement.Escape(p_str_filas(l_int_f)(l_int_c))
                ' The cell reference is a column letter plus a 1-based row, so cell 9 of the first
                ' row is J1. Only single letters are produced, which covers the ten columns used
                ' here.
                Dim l_str_ref As String = ChrW(65 + l_int_c) & (l_int_f + 1)
                ' Numeric strings become numeric cells and everything else becomes an inline
                ' string. A value like the period "2" therefore arrives as a number, while names
                ' and codes stay text.
                l_str_filas.Append(If(IsNumeric(l_str_valor), "<c r=""" & l_str_ref & """><v>" & l_str_valor & "</v></c>", "<c r=""" & l_str_ref & """ t=""inlineStr""><is><t>" & l_str_valor & "</t></is></c>"))
            Next
            l_str_filas.Append("</row>")
        Next
        ' The parts chain together: the content types declare the workbook and the sheet, the root
        ' relationship points to the workbook, and the workbook's rId1 resolves through its own
        ' .rels to sheet1, which holds the rows.
        Dim l_dic_partes As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
            {"_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""" & c_str_rel & "/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"},
            {"xl/workbook.xml", "<workbook " & c_str_ns & " xmlns:r=""" & c_str_rel & """><sheets><sheet name=""" & p_str_hoja & """ sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""" & c_str_rel & "/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"},
            {"xl/worksheets/sheet1.xml", "<worksheet " & c_str_ns & "><sheetData>" & l_str_filas.ToString() & "</sheetData></worksheet>"}}
        Using l_obj_flujo As New MemoryStream()
            ' leaveOpen True keeps the MemoryStream usable after the archive is disposed. The
            ' archive finishes writing only on dispose, so ToArray must come after its End Using.
            Using l_obj_zip As New ZipArchive(l_obj_flujo, ZipArchiveMode.Create, True)
                For Each l_par_parte As KeyValuePair(Of String, String) In l_dic_partes
                    ' Writes UTF-8 without a byte order mark, matching the declaration written at
                    ' the start of each part.
                    Using l_obj_escritor As New StreamWriter(l_obj_zip.CreateEntry(l_par_parte.Key).Open(), New UTF8Encoding(False))
                        l_obj_escritor.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & l_par_parte.Value)
                    End Using
                Next
            End Using
            Return l_obj_flujo.ToArray()
        End Using
    End Function

    <Fact>
    Public Sub CargarHojaEnElPopupCreaLasVisitasYMuestraElRegistroPorFila()
        ' Opens the contract form with the upload control loaded in its popup; the field and
        ' button names below belong to that popup.
        Dim l_obj_formulario As New Formulario("forms/cnt/cnt_contrato.aspx?id=1&control=cnt/pop_cargarVisitas.ascx")
        Dim l_str_malo As String() = f_str_fila("TMP-001", "01/03/2026", "Semanas", "2", "lunes", "", "No")
        ' The second row repeats the first but uses a serial the contract lacks, so a per-row
        ' error is logged next to a success.
        l_str_malo(1) = "NO-EXISTE"
        l_obj_formulario.s_adjuntar("ful_archivo", "visitas.xlsx", f_byt_xlsx("Visitas", m_str_encabezados, f_str_fila("TMP-001", "01/03/2026", "Semanas", "2", "lunes", "", "No"), l_str_malo))
        l_obj_formulario.s_fijar("txt_hoja", "Visitas")
        ' The update button sends the uploaded file and the sheet name typed in txt_hoja, which
        ' matches the sheet named in the workbook.
        l_obj_formulario.s_pulsar("pop_popup$ctl_componente$bti_actualizar")
        ' Line endings are normalized so the assertions hold whatever newline the page emits.
        Dim l_str_log As String = l_obj_formulario.f_str_campo("txtLog").Replace(vbCrLf, vbLf)
        ' Sheet row 1 is the header, so the data rows log as 2 and 3. For every 2 weeks on Monday
        ' from 01/03, the first Monday is 02/03, then +14 days up to 22/06. The next date, 06/07,
        ' passes the contract end, which gives 9 visits.
        Assert.Contains("Fila: 2" & vbLf & "Se crearon 9 visita(s) del 02/03/2026 al 22/06/2026", l_str_log)
        Assert.Contains("Fila: 3" & vbLf & "No existe el equipo con serial NO-EXISTE en el contrato " & m_str_numero, l_str_log)
        ' The TMP-001 rows are read back under tempario id 1.
        Assert.Equal("02/03 16/03 30/03 13/04 27/04 11/05 25/05 08/06 22/06", f_str_visitas(1))
        ' El registro queda en plantillas/temp, enlazado desde la página.
        Assert.Contains("logcontrato_catalogo.tempario_1.txt", l_obj_formulario.a_str_html)
        Assert.Contains("Fila: 3", Sitio.f_str_obtener("plantillas/temp/logcontrato_catalogo.tempario_1.txt"))
        ' Una hoja a la que le falta una columna la nombra.
        l_obj_formulario.s_adjuntar("ful_archivo", "visitas.xlsx", f_byt_xlsx("Visitas", m_str_encabezados.Take(9).ToArray()))
        l_obj_formulario.s_pulsar("pop_popup$ctl_componente$bti_actualizar")
        Assert.Contains("No existe la columna Proveedor", l_obj_formulario.f_str_campo("txtLog"))
    End Sub

    <Fact>
    Public Sub ProyectaCadaTipoDePeriodoHastaElFinDelContrato()
        ' The normalized table goes straight to the projection. Every 10 days gives 01/06, 11/06
        ' and 21/06, since 01/07 passes the end. Every 3 weeks on Monday from 01/05 starts on
        ' 04/05. Every 2 months on the last Tuesday gives 27/01, 31/03 and 26/05. Monthly on day
        ' 31 clamps to 30/04 and 30/06. Lower-case and "mensual" spellings of the type are
        ' accepted.
        Dim l_str_log As String = samcore.FabricaContrato.getContrato("01", "", 1).f_str_proyectarVisitasPeriodicas(f_dtt_hoja(m_str_normalizados,
            f_str_fila("TMP-001", "01/06/2026", "Días", "10", "", "", "No"),
            f_str_fila("TMP-002", "01/05/2026", "semanas", "3", "Lunes", "", ""),
            f_str_fila("TMP-005", "15/01/2026", "Meses", "2", "3", "último", "No"),
            f_str_fila("TMP-003", "01/04/2026", "mensual", "1", "31", "0", "No")), 1, "", "1")
        ' In this log, entries are separated by Environment.NewLine.
        Assert.StartsWith("Fila: 2" & Environment.NewLine & "Se crearon 3 visita(s) del 01/06/2026 al 21/06/2026" & Environment.NewLine & "Fila: 3", l_str_log)
        Assert.Equal("01/06 11/06 21/06", f_str_visitas(1))
        Assert.Equal("04/05 25/05 15/06", f_str_visitas(2))
        Assert.Equal("27/01 31/03 26/05", f_str_visitas(5))
        Assert.Equal("30/04 31/05 30/06", f_str_visitas(3))
    End Sub

    <Fact>
    Public Sub MueveAlDiaHabilRegistraElProveedorYNoRepiteVisitas()
        ' The weekly dates 06, 13, 20 and 27/06 each move two days, to 08, 15, 22 and 29/06,
        ' because the business-day flag is "Sí". "Dias" without an accent is accepted.
        Dim l_dtt_hoja As DataTable = f_dtt_hoja(m_str_normalizados, f_str_fila("TMP-001", "06/06/2026", "Dias", "7", "", "", "Sí"))
        Dim l_obj_contrato As samcore.IContrato = samcore.FabricaContrato.getContrato("01", "", 1)
        Assert.EndsWith("Se crearon 4 visita(s) del 08/06/2026 al 29/06/2026", l_obj_contrato.f_str_proyectarVisitasPeriodicas(l_dtt_hoja, 1, "", "1"))
        Assert.Equal("08/06 15/06 22/06 29/06", f_str_visitas(1))
        ' The row's provider NIT is stored as tercero id 2 in the configuration for this equipment
        ' and tempario.
        Assert.Equal(2, CInt(Datos.f_obj_valor("SELECT id_tercero_proveedor FROM cnt_configContrato WHERE id_contratoEquipo = @p0 AND [id_catalogo.tempario] = 1", m_int_idContratoEquipo)))
        ' A second run with the same table creates nothing and reports the 4 visits already
        ' present, so repeated uploads do not duplicate visits.
        Assert.EndsWith("Se crearon 0 visita(s) del 08/06/2026 al 29/06/2026 (4 ya existían)", l_obj_contrato.f_str_proyectarVisitasPeriodicas(l_dtt_hoja, 1, "", "1"))
    End Sub

    ''' <summary>
    ''' El cargue en el proceso (s_cargarInformacion(eid)) sin su página: la hoja sin sus filas vacías.
    ''' </summary>
    Private Class cargueEnProceso
        Inherits samm_controles.cargueArchivos

        Public Function f_dtt_sinFilasVacias(ByVal p_dtt_hoja As DataTable) As DataTable
            ' The sheet is merged into a new tablaHoja and its rows are accepted before the
            ' inherited removal drops the empty ones.
            m_dtt_archivo = New tablaHoja()
            m_dtt_archivo.Merge(p_dtt_hoja)
            m_dtt_archivo.AcceptChanges()
            s_removerFilasVacias()
            Return m_dtt_archivo
        End Function
    End Class

    <Fact>
    Public Sub ReportaConSuFilaLasQueNoSePuedenProyectar()
        ' Con los encabezados originales de la hoja y sin sus filas vacías (la 6), como en el cargue en el proceso.
        Dim l_str_filas As String()() = {
            f_str_fila("TMP-001", "01/03/2026", "Dias", "7", "", "", ""),
            f_str_fila("TMP-001", "01/03/2026", "Dias", "7", "", "", ""),
            f_str_fila("NO-EXISTE", "01/03/2026", "Dias", "7", "", "", ""),
            f_str_fila("TMP-001", "01/03/2026", "Dias", "7", "", "", ""),
            New String(9) {},
            f_str_fila("TMP-001", "01/07/2026", "Dias", "7", "", "", ""),
            f_str_fila("TMP-001", "01/03/2026", "Años", "1", "", "", "")}
        ' Each failing row breaks one rule: row 2 has an unknown contract, row 3 an unknown
        ' serial, row 4 an unknown tempario code and row 5 an unknown provider NIT.
        l_str_filas(0)(0) = "CNT-NO-EXISTE"
        l_str_filas(1)(1) = "NO-EXISTE"
        l_str_filas(3)(9) = "000-0"
        ' The projection returns (sheet row, message) pairs. The keys stay the original sheet row
        ' numbers even after the empty row is removed.
        Dim l_lst_log As List(Of KeyValuePair(Of Integer, String)) = New samcore.ProyeccionContrato().f_lst_proyectar(New cargueEnProceso().f_dtt_sinFilasVacias(f_dtt_hoja(m_str_encabezados, l_str_filas)), 1, "", "1")
        ' Row 6 is absent because it was removed as empty, while rows 7 and 8 keep their numbers.
        ' Each remaining row is rejected with its own message.
        Assert.Equal({"2 No existe el contrato CNT-NO-EXISTE",
                      "3 No existe el equipo con serial NO-EXISTE en el contrato " & m_str_numero,
                      "4 No existe el tempario con código de inventario NO-EXISTE",
                      "5 No existe el proveedor con NIT 000-0",
                      "7 La fecha inicial 01/07/2026 es posterior al fin del contrato (30/06/2026)",
                      "8 Tipo de periodo no válido (días, semanas o meses): Años"}, l_lst_log.Select(Function(r) r.Key & " " & r.Value).ToArray())
        ' Every row was rejected, so no visit exists for tempario 1.
        Assert.Equal("", f_str_visitas(1))
    End Sub

End Class
