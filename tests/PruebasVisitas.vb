Imports System.Text.RegularExpressions
Imports Xunit
Imports capadatos.samm_datos
Imports samm_logica

''' <summary>
''' Equipos y visitas del contrato: lo que hace una persona en el sitio y las
''' reglas en que se apoya.
''' </summary>
Public Class PruebasVisitas

    ''' <summary>
    ''' xUnit builds a new instance for each test, so Datos.s_preparar runs before every test rather
    ''' than once per class.
    ''' </summary>
    Public Sub New()
        Datos.s_preparar()
    End Sub

#Region "Datos propios"
    ''' <summary>
    ''' Contrato propio (CNT-VIS) del cliente 1; devuelve su id.
    ''' </summary>
    Private Shared Function f_int_contrato() As Integer
        ' Inserts a new contract for client 1 on each call and takes the value returned by
        ' f_lng_ejecutar as the new id. Its validity runs from 2026-01-01 to 2027-12-31, which
        ' covers the November and December 2026 visit dates the tests save.
        Return CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contrato (eid, contrato, numero, fechaInicio_ff, fechaFin_ff, id_tercero, id_tercero_servicio) VALUES ('1', 'Prueba de visitas', 'CNT-VIS', '2026-01-01', '2027-12-31', 1, 2)"))
    End Function

    ''' <summary>
    ''' Equipo nuevo (serie SV-&lt;id&gt;, horómetro 1000 leído el 01/11/2026) del modelo y la zona dados,
    ''' afiliado al contrato con el promedio dado; devuelve {equipo, contratoEquipo}.
    ''' </summary>
    Private Shared Function f_int_equipo(ByVal p_int_idContrato As Integer, ByVal p_int_idModelo As Integer, ByVal p_int_idZona As Integer, ByVal p_dbl_promedio As Double) As Integer()
        ' Horómetro 1000 read on 2026-11-01 is the base for the date and hour projections in
        ' NuevaVisitaPorHorometroYPorFecha and for the first expected date in
        ' FechaUltimaLecturaEsLaMasRecienteDeEquipoYTrazabilidad.
        Dim l_int_equipo As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO equ_equipo (eid, [id_catalogo.equipo], id_tercero, id_sucursal, id_zona, horometroActual, ultimaLectura_fh) VALUES ('1', @p0, 1, 2, @p1, 1000, '2026-11-01')", p_int_idModelo, p_int_idZona))
        ' Name and serial are set after the insert because they embed the generated id. Tests find
        ' an equipment in grid HTML by searching for "SV-" followed by that id.
        tablas.f_lng_ejecutar("UPDATE equ_equipo SET equipo = CONCAT('Equipo SV-', id), equipo_serial = CONCAT('SV-', id) WHERE id = @p0", l_int_equipo)
        ' Index 0 of the result is the equipment id and index 1 is the cnt_contratoEquipo id. The
        ' promedio is the hours per day used to project visits, and a promedio of 0 makes a new
        ' visit fail in NuevaVisitaRechazaEquipoSinPromedio.
        Return {l_int_equipo, CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contratoEquipo (eid, id_contrato, id_equipo, promedio, fecha_ff) VALUES ('1', @p0, @p1, @p2, '2026-01-01')", p_int_idContrato, l_int_equipo, p_dbl_promedio))}
    End Function

    ''' <summary>
    ''' Visita del equipo del contrato en la fecha dada con su afiliación (0: manual) y su OT; devuelve su id.
    ''' </summary>
    Private Shared Function f_int_visita(ByVal p_int_idContratoEquipo As Integer, ByVal p_dat_fecha As Date, Optional ByVal p_int_idOt As Integer = 0, Optional ByVal p_int_idDetalle As Integer = 0) As Integer
        ' Tempario is always 1. A detalle of 0 marks a manual visit, any other value one that
        ' comes from a detail, and an OT of 0 means none. The visit list filters on
        ' id_contratoDetalleVisita=0 to keep only manual visits.
        Return CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_visitaFija (eid, visitaFija, fecha_ff, id_contratoEquipo, id_contratoDetalleVisita, [id_catalogo.tempario], [id_documento.ot]) VALUES ('1', 'Prueba', @p0, @p1, @p2, 1, @p3)", p_dat_fecha, p_int_idContratoEquipo, p_int_idDetalle, p_int_idOt))
    End Function

    Private Shared Function f_bol_activo(ByVal p_str_tabla As String, ByVal p_int_id As Integer) As Boolean
        Return CBool(Datos.f_obj_valor("SELECT active FROM " & p_str_tabla & " WHERE id = @p0", p_int_id))
    End Function
#End Region

#Region "Página"
    ''' <summary>
    ''' HTML de la tabla con el id de cliente dado.
    ''' </summary>
    Private Shared Function f_str_tabla(ByVal p_frm As Formulario, ByVal p_str_id As String) As String
        ' The non-greedy Singleline match runs from the id attribute to the first closing table
        ' tag after it. It returns an empty string when no such id exists in the page.
        Return Regex.Match(p_frm.a_str_html, "id=""" & p_str_id & """.*?</table>", RegexOptions.Singleline).Value
    End Function

    ''' <summary>
    ''' El botón de imagen con el id de cliente dado se dibuja habilitado (Mono marca el deshabilitado solo con
    ''' la clase aspNetDisabled).
    ''' </summary>
    Private Shared Function f_bol_habilitado(ByVal p_frm As Formulario, ByVal p_str_id As String) As Boolean
        ' Only the first input tag carrying the id is checked, in lower case, so a disabled
        ' attribute or the aspNetDisabled class both count. If no tag matches, the empty value
        ' holds no "disabled" and the result is True.
        Return Not Regex.Match(p_frm.a_str_html, "<input[^>]*id=""" & p_str_id & """[^>]*>").Value.ToLower().Contains("disabled")
    End Function

#End Region

#Region "Reglas"
    ''' <summary>
    ''' Role 1 is granted crear and eliminar on cnt_visitafija, and the web helper answers the same
    ''' with a string role and different letter case. Role 2 is refused, and so is the aprobar
    ''' action. A freshly constructed Seguridad answers False for crear.
    ''' </summary>
    <Fact>
    Public Sub PermisoDelCronogramaSegunRol()
        Assert.True(Contrato.f_bol_permisoCronograma(1, "cnt_visitafija", "eliminar"))
        Assert.True(samm_web.web.f_bol_permisoCronograma("1", "CNT_VisitaFija", "Crear"))
        Assert.False(Contrato.f_bol_permisoCronograma(2, "cnt_visitafija", "eliminar"))
        Assert.False(Contrato.f_bol_permisoCronograma(1, "cnt_visitafija", "aprobar"))
        Assert.False(New Seguridad().f_bln_tienePermiso("cnt_visitafija", "crear"))
    End Sub

    ''' <summary>
    ''' Three visits relative to today isolate the rule. The past one at −10 days and the future one
    ''' at +10 days with OT 1 stay active, and only the future one at +20 days without an OT is
    ''' deactivated together with the contract link. An empty string from
    ''' f_str_eliminarEquipoContrato is expected.
    ''' </summary>
    <Fact>
    Public Sub QuitarEquipoDesactivaSoloSusVisitasFuturasSinOt()
        Dim l_int_ce As Integer = f_int_equipo(f_int_contrato(), 7, 2, 0)(1)
        Dim l_int_pasada As Integer = f_int_visita(l_int_ce, Date.Today.AddDays(-10))
        Dim l_int_conOt As Integer = f_int_visita(l_int_ce, Date.Today.AddDays(10), 1)
        Dim l_int_sinOt As Integer = f_int_visita(l_int_ce, Date.Today.AddDays(20))
        Assert.Equal("", Contrato.f_str_eliminarEquipoContrato(l_int_ce, "1", 1))
        Assert.False(f_bol_activo("cnt_contratoEquipo", l_int_ce))
        Assert.True(f_bol_activo("cnt_visitaFija", l_int_pasada))
        Assert.True(f_bol_activo("cnt_visitaFija", l_int_conOt))
        Assert.False(f_bol_activo("cnt_visitaFija", l_int_sinOt))
    End Sub

    ''' <summary>
    ''' The equipment alone gives 2026-11-01. The trace dated 2026-11-20 with horómetro 1100 then
    ''' wins, but the later 2026-12-01 trace has horómetro 0 and is not taken. So the expected
    ''' result is 11/20, not 12/01.
    ''' </summary>
    <Fact>
    Public Sub FechaUltimaLecturaEsLaMasRecienteDeEquipoYTrazabilidad()
        Dim l_int_equipo As Integer = f_int_equipo(f_int_contrato(), 6, 2, 8)(0)
        Assert.Equal(#11/1/2026#, Equipo.f_dat_fechaUltimaLectura(l_int_equipo, "1"))
        tablas.f_lng_ejecutar("INSERT INTO equ_trazabilidad (eid, fecha_ff, horometro, id_equipo) VALUES ('1', '2026-11-20', 1100, @p0), ('1', '2026-12-01', 0, @p0)", l_int_equipo)
        Assert.Equal(#11/20/2026#, Equipo.f_dat_fechaUltimaLectura(l_int_equipo, "1"))
    End Sub

#End Region

#Region "Trabajos"
    <Fact>
    Public Sub EquiposFiltraPorZonaConSubzonasGuardaPrecioYQuitaEquipo()
        Dim l_int_contrato As Integer = f_int_contrato()
        ' Zone 3 holds the equipment the test calls Medellín and zone 5 the one it calls
        ' Barranquilla. Both have promedio 0.
        Dim l_int_medellin As Integer() = f_int_equipo(l_int_contrato, 7, 3, 0)
        Dim l_int_barranquilla As Integer() = f_int_equipo(l_int_contrato, 7, 5, 0)
        Dim l_int_visita As Integer = f_int_visita(l_int_medellin(1), Date.Today.AddDays(5))
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=" & l_int_contrato)
        ' Región Andina (01) trae también Medellín (0102), no Barranquilla (0303).
        l_frm.s_fijar("inc_equipos$bus_zona$ddl_valor", "1")
        l_frm.s_pulsar("inc_equipos$bti_busqueda")
        Dim l_str_grilla As String = f_str_tabla(l_frm, "inc_equipos_grd_equipo")
        Assert.Contains("SV-" & l_int_medellin(0), l_str_grilla)
        Assert.DoesNotContain("SV-" & l_int_barranquilla(0), l_str_grilla)
        Assert.Contains("   1</a>", l_str_grilla)
        ' The price uses the es-CO decimal comma, so "2500,5" must be read as 2500.5. ctl02 is the
        ' first data row of the GridView, after the header row.
        l_frm.s_fijar("grd_equipo$ctl02$txt_visita", "2500,5")
        l_frm.s_pulsar("inc_equipos$bti_aceptar")
        Assert.Equal(2500.5, New cnt_contratoEquipo(l_int_medellin(1), 1).a_dbl_precioVisita)
        ' After the zone filter, only the Medellín equipment is listed, so row 0 is the one
        ' removed.
        l_frm.s_postback("inc_equipos$grd_equipo", "Select$0")
        l_frm.s_pulsar("inc_equipos$bti_eliminar")
        Assert.DoesNotContain("SV-" & l_int_medellin(0), f_str_tabla(l_frm, "inc_equipos_grd_equipo"))
        Assert.False(f_bol_activo("cnt_contratoEquipo", l_int_medellin(1)))
        Assert.False(f_bol_activo("cnt_visitaFija", l_int_visita))
        ' La lista cambió: eliminar otra vez no quita nada sin elegir de nuevo una fila.
        l_frm.s_pulsar("inc_equipos$bti_eliminar")
        Assert.True(f_bol_activo("cnt_contratoEquipo", l_int_barranquilla(1)))
        ' Un contrato sin guardar (id 0) también se muestra.
        Assert.Contains("Contrato 0 ", Sitio.f_str_obtener("forms/cnt/cnt_contrato.aspx?id=0"))
    End Sub

    ''' <summary>
    ''' Eleven manual visits on days 1–11, a manual one with OT on day 12 and a detail-generated one
    ''' on day 13. The manual filter leaves 12 rows, so page 1 shows 10. Page 2 holds the other two,
    ''' the OT one among them, and never the generated one.
    ''' </summary>
    <Fact>
    Public Sub VisitasFiltraPaginaYSeleccionHabilitaBotones()
        Dim l_int_contrato As Integer = f_int_contrato()
        Dim l_int_ce As Integer = f_int_equipo(l_int_contrato, 7, 2, 0)(1)
        For l_int_dia As Integer = 1 To 11
            f_int_visita(l_int_ce, Date.Today.AddDays(l_int_dia))
        Next
        Dim l_int_conOt As Integer = f_int_visita(l_int_ce, Date.Today.AddDays(12), 1)
        Dim l_int_generada As Integer = f_int_visita(l_int_ce, Date.Today.AddDays(13), 0, 1)
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=" & l_int_contrato)
        ' The search date is 30 days ahead, beyond every inserted visit.
        l_frm.s_fijar("fec_fecha_ff_bus$txt_fecha", Date.Today.AddDays(30).ToString("dd/MM/yyyy"))
        l_frm.s_fijar("inc_visitas$rbl_modo", "id_contratoDetalleVisita=0")
        l_frm.s_pulsar("inc_visitas$bti_aceptar")
        ' Each grid row carries one Select$ postback link, so the count of those links is the
        ' count of rows on the page.
        Assert.Equal(10, Regex.Matches(f_str_tabla(l_frm, "inc_visitas_grd_visitas"), "Select\$").Count)
        l_frm.s_postback("inc_visitas$grd_visitas", "Page$2")
        Dim l_str_grilla As String = f_str_tabla(l_frm, "inc_visitas_grd_visitas")
        Assert.Contains(">" & l_int_conOt & "</span>", l_str_grilla)
        Assert.DoesNotContain(">" & l_int_generada & "</span>", l_str_grilla)
        Assert.Contains("doc_documento_ot.aspx?id=1", l_str_grilla)
        ' On page 2, row 0 is a visit without an OT, so edit and delete are both enabled. Row 1 is
        ' the day-12 visit with OT 1, which can still be edited but not deleted.
        l_frm.s_postback("inc_visitas$grd_visitas", "Select$0")
        Assert.True(f_bol_habilitado(l_frm, "inc_visitas_bti_editar"))
        Assert.True(f_bol_habilitado(l_frm, "inc_visitas_bti_eliminar"))
        l_frm.s_postback("inc_visitas$grd_visitas", "Select$1")
        Assert.True(f_bol_habilitado(l_frm, "inc_visitas_bti_editar"))
        Assert.False(f_bol_habilitado(l_frm, "inc_visitas_bti_eliminar"))
        ' Al refrescar, la visita recordada con OT sigue sin poder eliminarse.
        l_frm.s_pulsar("inc_visitas$bti_aceptar")
        Assert.False(f_bol_habilitado(l_frm, "inc_visitas_bti_eliminar"))
    End Sub

    ''' <summary>
    ''' Abre la nueva visita desde la lista de visitas (visitas desde el 01/11/2026) y elige el equipo y el tempario.
    ''' </summary>
    Private Shared Function f_frm_nuevaVisita(ByVal p_int_idContrato As Integer, ByVal p_int_idEquipo As Integer, ByVal p_int_idTempario As Integer, Optional ByVal p_str_navegador As String = Nothing) As Formulario
        ' Without a user agent, the page is requested without client-side validation.
        ' c_str_navegador makes the page emit its validation script.
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=" & p_int_idContrato, p_str_navegador)
        ' The list date matches the equipment's last reading of 01/11/2026.
        l_frm.s_fijar("fec_fecha_ff$txt_fecha", "01/11/2026")
        l_frm.s_pulsar("inc_visitas$bti_nuevo")
        l_frm.s_fijar("ctl_componente$bus_equipo$ddl_valor", CStr(p_int_idEquipo))
        ' Changing the equipment is posted back before the tempario is set.
        l_frm.s_postback("ctl_componente$bus_equipo$ddl_valor", "")
        l_frm.s_fijar("ctl_componente$bus_tempario$ddl_valor", CStr(p_int_idTempario))
        Return l_frm
    End Function

    ''' <summary>
    ''' By horómetro, 1080 − 1000 = 80 h, and 80 h at 8 h per day is 10 days after 01/11/2026,
    ''' giving 11/11/2026. By date, 11/12/2026 is 30 + 10 = 40 days after the reading, so 1000 + 40
    ''' × 8 = 1320 h.
    ''' </summary>
    <Fact>
    Public Sub NuevaVisitaPorHorometroYPorFecha()
        Dim l_int_contrato As Integer = f_int_contrato()
        Dim l_int_ids As Integer() = f_int_equipo(l_int_contrato, 6, 2, 8)
        ' Pedida por un navegador: elegir horómetro o fecha es obligatorio en el cliente.
        Dim l_frm As Formulario = f_frm_nuevaVisita(l_int_contrato, l_int_ids(0), 3, c_str_navegador)
        ' With the browser user agent, the validator's error message is written into the page and
        ' no line changes its enabled state.
        Assert.Contains("rfv_ajustarManuales.errormessage", l_frm.a_str_html)
        Assert.DoesNotContain("rfv_ajustarManuales.enabled", l_frm.a_str_html)
        ' Por horómetro sin horómetro: el aviso y el popup sigue abierto.
        l_frm.s_marcar("ctl_componente$rbl_ajustarManuales", "0")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        Assert.Contains(Resources.res_mensajes.camposObligatorios & ": Horómetro", l_frm.a_str_html)
        ' Por horómetro: 1080 h con 1000 h el 01/11/2026 y 8 h por día son 10 días después.
        l_frm.s_fijar("ctl_componente$txt_horometro", "1080")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        ' When the save succeeds, the popup is gone and no ctl_componente markup remains in the
        ' page.
        Assert.DoesNotContain("ctl_componente", l_frm.a_str_html)
        Assert.Contains("11/11/2026", f_str_tabla(l_frm, "inc_visitas_grd_visitas"))
        ' Por fecha: 40 días después de la lectura son 1000 + 40 x 8 horas.
        l_frm = f_frm_nuevaVisita(l_int_contrato, l_int_ids(0), 4)
        l_frm.s_marcar("ctl_componente$rbl_ajustarManuales", "1")
        l_frm.s_fijar("ctl_componente$fec_fecha$txt_fecha", "11/12/2026")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        ' Ordering by fecha_ff lines up both arrays with the horómetro visit first.
        Dim l_dtt As DataTable = tablas.f_dtt_ejecutarcomando("SELECT fecha_ff, horometro FROM cnt_visitaFija WHERE id_contratoEquipo = @p0 ORDER BY fecha_ff", l_int_ids(1))
        Assert.Equal({#11/11/2026#, #12/11/2026#}, (From r As DataRow In l_dtt.Rows Select CDate(r(0))).ToArray())
        Assert.Equal({1080.0, 1320.0}, (From r As DataRow In l_dtt.Rows Select CDbl(r(1))).ToArray())
    End Sub

    ''' <summary>
    ''' Promedio 0 leaves no hours per day to project with, so saving shows ValidarpromedioHoras and
    ''' no visit row is written.
    ''' </summary>
    <Fact>
    Public Sub NuevaVisitaRechazaEquipoSinPromedio()
        Dim l_int_contrato As Integer = f_int_contrato()
        Dim l_int_ids As Integer() = f_int_equipo(l_int_contrato, 6, 2, 0)
        Dim l_frm As Formulario = f_frm_nuevaVisita(l_int_contrato, l_int_ids(0), 3)
        l_frm.s_marcar("ctl_componente$rbl_ajustarManuales", "0")
        l_frm.s_fijar("ctl_componente$txt_horometro", "1080")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        Assert.Contains(samcore.Aplicacion.f_str_textoRecurso("res_mensajes", "ValidarpromedioHoras"), l_frm.a_str_html)
        Assert.Equal(0L, CLng(Datos.f_obj_valor("SELECT COUNT(*) FROM cnt_visitaFija WHERE id_contratoEquipo = @p0", l_int_ids(1))))
    End Sub

    ''' <summary>
    ''' Delete is a two-step flow: the list button opens a confirmation popup, and that popup's own
    ''' delete button deactivates the visit. After confirming, the popup closes and the list's
    ''' delete button is disabled again.
    ''' </summary>
    <Fact>
    Public Sub EliminaVisitaManualYRefrescaLista()
        Dim l_int_contrato As Integer = f_int_contrato()
        Dim l_int_visita As Integer = f_int_visita(f_int_equipo(l_int_contrato, 7, 2, 0)(1), Date.Today.AddDays(3))
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=" & l_int_contrato)
        l_frm.s_postback("inc_visitas$grd_visitas", "Select$0")
        l_frm.s_pulsar("inc_visitas$bti_eliminar")
        Assert.Contains(Resources.res_mensajes.confirmarEliminacion, l_frm.a_str_html)
        l_frm.s_pulsar("ctl_componente$bti_eliminar")
        Assert.False(f_bol_activo("cnt_visitaFija", l_int_visita))
        Assert.DoesNotContain("ctl_componente", l_frm.a_str_html)
        Assert.False(f_bol_habilitado(l_frm, "inc_visitas_bti_eliminar"))
    End Sub

    ''' <summary>
    ''' The consultation popup opens through the control and parametro query values. Equipment 2
    ''' lists contract CNT-000 with a link to contract 1 and shows equipoEnContrato.
    ''' </summary>
    <Fact>
    Public Sub ConsultaContratosDelEquipoOMensajeSinContrato()
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=1&control=cnt/pop_consultar.ascx&parametro=1")
        l_frm.s_fijar("ctl_componente$bus_equipo$ddl_valor", "2")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        Dim l_str_grilla As String = f_str_tabla(l_frm, "pop_popup_ctl_componente_grv_contratos")
        Assert.Contains("CNT-000", l_str_grilla)
        Assert.Contains("cnt_contrato.aspx?id=1", l_str_grilla)
        Assert.Contains(Resources.res_mensajes.equipoEnContrato, l_frm.a_str_html)
        ' An equipment with only eid and name belongs to no contract, so equipoNoContrato is
        ' expected.
        Dim l_int_suelto As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO equ_equipo (eid, equipo) VALUES ('1', 'Equipo sin contrato')"))
        ' A new form is opened so the second query starts from the empty popup.
        l_frm = New Formulario("forms/cnt/cnt_contrato.aspx?id=1&control=cnt/pop_consultar.ascx&parametro=1")
        l_frm.s_fijar("ctl_componente$bus_equipo$ddl_valor", CStr(l_int_suelto))
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        Assert.Contains(Resources.res_mensajes.equipoNoContrato, l_frm.a_str_html)
    End Sub

    <Fact>
    Public Sub DetalleDeProgramacionMuestraLasFilasQueNoQuedaronOk()
        ' Each row template takes a serial and a motivo.
        Dim l_str_fila As String = "<f><NumeroContrato>CNT-001</NumeroContrato><SerialEquipo>{0}</SerialEquipo><CodigoInventarioCatalogo>TMP-003</CodigoInventarioCatalogo><FechaInicial>01/02/2027</FechaInicial><motivo>{1}</motivo></f>"
        Dim l_str_xml As String = "<d>" & String.Format(l_str_fila, "MC25-0001", "ok") & String.Format(l_str_fila, "XX-9", "Equipo no encontrado") & "</d>"
        ' The parametro is "x|" followed by the XML, escaped for the query string.
        Dim l_str_html As String = Sitio.f_str_obtener("forms/cnt/cnt_contrato.aspx?id=1&control=cnt/pop_detalleProgramacion.ascx&parametro=" & Uri.EscapeDataString("x|" & l_str_xml))
        ' The pattern has no id= prefix, so it matches from the first occurrence of
        ' grd_programacion" in the page.
        Dim l_str_grilla As String = Regex.Match(l_str_html, "grd_programacion"".*?</table>", RegexOptions.Singleline).Value
        Assert.Contains("Equipo no encontrado", l_str_grilla)
        Assert.Contains(">Motivo<", l_str_grilla)
        ' The row whose motivo is "ok" is left out, and only the row with "Equipo no encontrado"
        ' is shown under the Motivo column.
        Assert.DoesNotContain("MC25-0001", l_str_grilla)
    End Sub

#End Region

End Class
