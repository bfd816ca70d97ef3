Imports System.Text.RegularExpressions
Imports Xunit
Imports capadatos.samm_datos
Imports samm_catalogos
Imports samm_logica

''' <summary>
''' Afiliación de equipos, sus temparios, renovación del contrato y detalle de visita.
''' </summary>
Public Class PruebasAfiliacion

    Public Sub New()
        Datos.s_preparar()
    End Sub

    ''' <summary>
    ''' Contrato propio (CNT-AF) con una afiliación de equipos nuevos de los modelos dados (el 6 lleva
    ''' horómetro), leídos en 100 h el 01/11/2026; devuelve {afiliación, contrato, contratoEquipo...}.
    ''' </summary>
    Private Shared Function f_int_nuevaAfiliacion(ByVal p_bol_porTrabajo As Boolean, ByVal ParamArray p_int_modelos As Integer()) As Integer()
        Dim l_int_contrato As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contrato (eid, numero, fechaInicio_ff, fechaFin_ff, id_tercero) VALUES ('1', 'CNT-AF', '2026-01-01', '2027-12-31', 1)"))
        Dim l_lst_ids As New List(Of Integer) From {CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contratoDetalleVisita (eid, id_contrato, porTrabajo) VALUES ('1', @p0, @p1)", l_int_contrato, p_bol_porTrabajo)), l_int_contrato}
        For Each l_int_modelo As Integer In p_int_modelos
            Dim l_int_equipo As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO equ_equipo (eid, equipo, [id_catalogo.equipo], id_tercero, id_sucursal, horometroActual, ultimaLectura_fh, fechaPuestaMarcha_fh) VALUES ('1', @p0, @p1, 1, 1, 100, '2026-11-01', '2026-06-01')", "Equipo AF-" & l_int_modelo, l_int_modelo))
            tablas.f_lng_ejecutar("INSERT INTO equ_trazabilidad (eid, fecha_ff, horometro, id_equipo) VALUES ('1', '2026-11-01', 100, @p0)", l_int_equipo)
            l_lst_ids.Add(CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contratoEquipo (eid, id_contrato, id_equipo, id_contratoDetalleVisita, promedio) VALUES ('1', @p0, @p1, @p2, 8)", l_int_contrato, l_int_equipo, l_lst_ids(0))))
        Next
        Return l_lst_ids.ToArray()
    End Function

    ''' <summary>
    ''' Visita del equipo del contrato con su afiliación (0: manual), tempario y fecha; devuelve su id.
    ''' </summary>
    Private Shared Function f_int_visita(ByVal p_int_idContratoEquipo As Integer, ByVal p_int_idDetalle As Integer, ByVal p_bol_porTrabajo As Boolean, ByVal p_int_idTempario As Integer, ByVal p_dat_fecha As Date) As Integer
        Return CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_visitaFija (eid, visitaFija, esPorTrabajo, fecha_ff, id_contratoEquipo, id_contratoDetalleVisita, [id_catalogo.tempario]) VALUES ('1', 'Visita AF', @p0, @p1, @p2, @p3, @p4)", p_bol_porTrabajo, p_dat_fecha, p_int_idContratoEquipo, p_int_idDetalle, p_int_idTempario))
    End Function

    ''' <summary>
    ''' OT (vigente o eliminada) del equipo del contrato dado, con el tempario 1, cerrada en la fecha dada.
    ''' </summary>
    Private Shared Sub s_ot(ByVal p_int_idContratoEquipo As Integer, ByVal p_dat_cierre As Date, ByVal p_bol_activa As Boolean)
        Dim l_int_ot As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO [doc_documento.ot] (eid, active, fechaCierre_ff, id_equipo) SELECT '1', @p0, @p1, id_equipo FROM cnt_contratoEquipo WHERE id = @p2", p_bol_activa, p_dat_cierre, p_int_idContratoEquipo))
        tablas.f_lng_ejecutar("INSERT INTO [doc_documento_catalogo.tempario] (eid, id_documento, [id_catalogo.tempario]) VALUES ('1', @p0, 1)", l_int_ot)
    End Sub

    ''' <summary>
    ''' Formulario del contrato con el control dado abierto en su popup.
    ''' </summary>
    Private Shared Function f_frm_popup(ByVal p_int_idContrato As Integer, ByVal p_str_control As String, ByVal p_str_parametro As String) As Formulario
        Return New Formulario("forms/cnt/cnt_contrato.aspx?id=" & p_int_idContrato & "&control=cnt/" & p_str_control & ".ascx&parametro=" & p_str_parametro)
    End Function

    <Theory>
    <InlineData(1300, "El horómetro es menor que una lectura anterior")>
    <InlineData(1500, "El horómetro es mayor que una lectura posterior")>
    <InlineData(1350, "")>
    Public Sub LecturaEntreLaAnteriorYLaPosterior(ByVal p_dbl_horometro As Double, ByVal p_str_mensaje As String)
        ' El montacargas marcó 1310 el 30/06/2026 y 1420 el 10/09/2026.
        Assert.Equal(p_str_mensaje, Equipo.f_str_horometroValido(p_dbl_horometro, 1, #7/1/2026#))
    End Sub

    <Fact>
    Public Sub QuitarEquipoYTerminarAfiliacion()
        Dim l_int_id As Integer = f_int_nuevaAfiliacion(True, 6, 7)(0)
        Dim l_afi As New afiliacion(l_int_id)
        Assert.Equal(0, l_afi.a_int_idTempario)
        Dim l_str_equipos As String() = l_afi.f_strV_getEquipos()
        Assert.Equal(2, l_str_equipos.Length)

        l_afi.s_quitarEquipo(CInt(l_str_equipos(0)))
        Assert.Equal({l_str_equipos(1)}, l_afi.f_strV_getEquipos())
        Assert.Equal(1, l_afi.f_int_numequipos())

        l_afi.s_terminar()
        Assert.Equal(Date.Today, CDate(Datos.f_obj_valor("SELECT fecha_ff FROM cnt_contratoDetalleVisita WHERE id = @p0", l_int_id)))
    End Sub

    <Fact>
    Public Sub InformacionDeEquiposDeLaAfiliacion()
        Dim l_int_ids As Integer() = f_int_nuevaAfiliacion(True, 6, 7)
        Dim l_str_url As String = "forms/cnt/cnt_afiliacion.aspx?id=" & l_int_ids(0)
        Dim l_frm As New Formulario(l_str_url)
        Assert.Contains("Equipo AF-7", l_frm.a_str_html)

        ' Lecturas: una menor que la anterior se rechaza; una válida queda en el equipo.
        l_frm.s_fijar("ctl02$txt_horometro", "90")
        l_frm.s_pulsar("bti_guardargrilla")
        Assert.Contains("menor que una lectura anterior para el equipo: Equipo AF-6", l_frm.a_str_html)
        l_frm.s_fijar("ctl02$txt_horometro", "250,5")
        l_frm.s_fijar("ctl02$fec$txt_fecha", "01/12/2026")
        l_frm.s_fijar("ctl02$txt_promedio", "5")
        l_frm.s_pulsar("bti_guardargrilla")
        Dim l_int_equipo As Integer = CInt(Datos.f_obj_valor("SELECT id_equipo FROM cnt_contratoEquipo WHERE id = @p0", l_int_ids(2)))
        Assert.Equal(250.5, New equ_equipo(l_int_equipo, -1).a_dbl_horometroActual)
        Assert.Equal(5, New equ_equipo(l_int_equipo, -1).a_dbl_promedioHoras)

        ' Temparios del equipo: sin el 5, quedan 2.
        l_frm.s_postback("ctl02$lnk_temparios", "")
        l_frm.s_marcar("ctl04$chb_proyectar", Nothing)
        l_frm.s_pulsar("ctl_componente$bti_aceptar")
        Assert.Contains(">2</a>", l_frm.a_str_html)

        ' Quitar el segundo equipo; generar y terminar.
        l_frm.s_postback("grd_equipos", "Select$1")
        l_frm.s_pulsar("bti_eliminar")
        Assert.DoesNotContain("Equipo AF-7", l_frm.a_str_html)
        Assert.Equal(0, CInt(Datos.f_obj_valor("SELECT id_contratoDetalleVisita FROM cnt_contratoEquipo WHERE id = @p0", l_int_ids(3))))
        l_frm.s_pulsar("bti_generar")
        Assert.Contains("Los datos se actualizaron correctamente.", l_frm.a_str_html)
        Assert.Equal(Date.Today, CDate(Datos.f_obj_valor("SELECT fecha_ff FROM cnt_contratoDetalleVisita WHERE id = @p0", l_int_ids(0))))
        Assert.True(CInt(Datos.f_obj_valor("SELECT COUNT(*) FROM cnt_visitaFija WHERE active = 1 AND id_contratoEquipo = @p0", l_int_ids(2))) > 0)

        ' Atrás: al formulario del contrato.
        l_frm = New Formulario(l_str_url)
        l_frm.s_pulsar("bti_atras")
        Assert.Contains("Contrato " & l_int_ids(1), l_frm.a_str_html)
    End Sub

    <Fact>
    Public Sub TempariosDeUnEquipo()
        ' Afiliación 1 de la demostración: el montacargas con su OT 1 del tempario 3.
        Dim l_frm As New Formulario("forms/cnt/cnt_afiliacion.aspx?id=1")
        l_frm.s_postback("ctl02$lnk_temparios", "")
        Assert.Contains("Tempario: 3/3", l_frm.a_str_html)
        Assert.Contains("Servicio de 1000 horas", l_frm.a_str_html)
        Assert.Contains("OT - 1001 (1420 h)", l_frm.a_str_html)
        Assert.Contains("10/09/2026", l_frm.a_str_html)
        l_frm.s_marcar("ctl03$chb_proyectar", Nothing)
        l_frm.s_pulsar("ctl_componente$bti_aceptar")
        Assert.Contains(">2</a>", l_frm.a_str_html)
    End Sub

    <Fact>
    Public Sub UltimoTrabajoDelEquipoYAvisoDeEquipoSinTemparios()
        ' Sin fecha de la afiliación, el tempario 1 (cada 30 días) parte de la última OT vigente del
        ' equipo (05/12/2026), no de su puesta en marcha.
        Dim l_int_ids As Integer() = f_int_nuevaAfiliacion(True, 7)
        s_ot(l_int_ids(2), #12/5/2026#, True)
        Dim l_frm As New Formulario("forms/cnt/cnt_afiliacion.aspx?id=" & l_int_ids(0))
        l_frm.s_pulsar("bti_generar")
        Assert.Equal(#1/4/2027#, CDate(Datos.f_obj_valor("SELECT MIN(fecha_ff) FROM cnt_visitaFija WHERE id_contratoEquipo = @p0 AND [id_catalogo.tempario] = 1", l_int_ids(2))))

        ' Un equipo de un modelo sin temparios: el aviso, y generar queda deshabilitado.
        Dim l_int_modelo As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO [cat_catalogo.equipo] (eid, [catalogo.equipo]) VALUES ('1', 'Modelo sin temparios')"))
        l_frm = New Formulario("forms/cnt/cnt_afiliacion.aspx?id=" & f_int_nuevaAfiliacion(True, l_int_modelo)(0))
        Assert.Contains(samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "equiposContratoSinTempario"), l_frm.a_str_html)
        Assert.Contains("disabled", Regex.Match(l_frm.a_str_html, "<input[^>]*id=""[^""]*bti_generar""[^>]*>").Value)
    End Sub

    <Fact>
    Public Sub UltimoMantenimientoDeUnTemparioQueRigePorDias()
        ' Tempario de 10 días o 1000 horas en un modelo con horómetro: sin promedio rigen los días.
        Dim l_int_tempario As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO [cat_catalogo.tempario] (eid, [catalogo.tempario], periodoDias, periodoHoras, esCiclico, proyectar) VALUES ('1', 'Días u horas', 10, 1000, 1, 1)"))
        Dim l_int_modelo As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO [cat_catalogo.equipo] (eid, [catalogo.equipo], manejaHorometro) VALUES ('1', 'Modelo con horómetro', 1)"))
        tablas.f_lng_ejecutar("INSERT INTO [cat_catalogo.equipo_catalogo.tempario] (eid, [id_catalogo.equipo], [id_catalogo.tempario]) VALUES ('1', @p0, @p1)", l_int_modelo, l_int_tempario)
        Dim l_int_ids As Integer() = f_int_nuevaAfiliacion(True, l_int_modelo)
        tablas.f_lng_ejecutar("UPDATE cnt_contratoDetalleVisita SET fecha_ff = '2026-12-01' WHERE id = @p0", l_int_ids(0))
        ' La OT eliminada, más reciente, no cuenta como último mantenimiento.
        s_ot(l_int_ids(2), #11/25/2026#, True)
        s_ot(l_int_ids(2), #11/29/2026#, False)
        Dim l_frm As New Formulario("forms/cnt/cnt_afiliacion.aspx?id=" & l_int_ids(0))
        l_frm.s_postback("ctl02$lnk_temparios", "")
        ' La fila es de días: su fecha es la del último mantenimiento.
        Assert.Equal("25/11/2026", l_frm.f_str_campo("grd_tempario$ctl02$fec_ultimo$txt_fecha"))
    End Sub

    <Fact>
    Public Sub RenovarContrato()
        Dim l_int_ids As Integer() = f_int_nuevaAfiliacion(False, 7)
        tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET [id_documento.ot] = 1 WHERE id = @p0", f_int_visita(l_int_ids(2), l_int_ids(0), False, 1, #6/1/2027#))
        Dim l_frm As Formulario = f_frm_popup(l_int_ids(1), "pop_renovarContrato", CStr(l_int_ids(1)))
        Assert.Equal("31/12/2027", l_frm.f_str_campo("fec_fecha$txt_fecha"))

        ' Una fecha ya pasada; una anterior a la visita con OT del 01/06/2027; una posterior.
        For Each l_str_caso As String() In {({"01/12/2026", "La fecha no es válida."}), ({"31/03/2027", "El contrato tiene órdenes de trabajo después de esa fecha."}), ({"31/07/2027", "Los datos se actualizaron correctamente."})}
            l_frm.s_fijar("fec_fecha$txt_fecha", l_str_caso(0))
            l_frm.s_pulsar("ctl_componente$bti_aceptar")
            Assert.Contains(l_str_caso(1), l_frm.a_str_html)
        Next
        Assert.Equal(#7/31/2027#, New cnt_contrato(l_int_ids(1), -1).a_dat_fechaFin_ff)
    End Sub

    <Fact>
    Public Sub DetalleDeVisita()
        ' Afiliación por trabajo del montacargas (ce 2) y de un aire (ce 3).
        Dim l_int_ids As Integer() = f_int_nuevaAfiliacion(True, 6, 7)
        Dim l_int_porHoras As Integer = f_int_visita(l_int_ids(2), l_int_ids(0), True, 3, #2/1/2027#)
        Dim l_int_visita As Integer = f_int_visita(l_int_ids(3), l_int_ids(0), False, 1, #3/1/2027#)
        Dim l_int_manual As Integer = f_int_visita(l_int_ids(3), 0, False, 1, #5/1/2027#)

        ' Información: la ayuda del equipo es su modelo y su nombre.
        Dim l_frm As Formulario = f_frm_popup(l_int_ids(1), "pop_detalleVisita", CStr(l_int_visita))
        Assert.Contains("Industrias Andinas S.A.S.", l_frm.a_str_html)
        Assert.Contains("01/03/2027", l_frm.a_str_html)
        Assert.Contains("title=""Aire acondicionado 24000 BTU - Equipo AF-7""", l_frm.a_str_html)

        ' Repuestos: agregar, poner precio, quitar.
        l_frm.s_fijar("ctl_componente$bus_catalogo$ddl_valor", "3")
        l_frm.s_postback("ctl_componente$bus_catalogo$ddl_valor", "")
        l_frm.s_fijar("grd_catalogo$ctl02$txt_precio", "70000")
        l_frm.s_pulsar("ctl_componente$bti_aceptar")
        Dim l_str_repuesto As String = "SELECT {0} FROM cnt_visitaFija_catalogo WHERE id_visitaFija = @p0 AND id_catalogo = 3"
        Assert.Equal(70000.0, CDbl(Datos.f_obj_valor(String.Format(l_str_repuesto, "precio"), l_int_visita)))
        l_frm.s_postback("grd_catalogo", "Delete$0")
        Assert.False(CBool(Datos.f_obj_valor(String.Format(l_str_repuesto, "active"), l_int_visita)))

        ' Correr la visita una semana: queda su fecha original.
        l_frm.s_fijar("fec_fechaOT$txt_fecha", "08/03/2027")
        l_frm.s_pulsar("bti_corrimiento")
        Assert.Equal(#3/8/2027#, New cnt_visitaFija(l_int_visita, -1).a_dat_fecha_ff)
        Assert.Equal(#3/1/2027#, CDate(Datos.f_obj_valor("SELECT fechaOriginal_ff FROM cnt_corrimientoVisitaFija WHERE id_visitaFija = @p0", l_int_visita)))

        ' Eliminar una visita manual.
        l_frm = f_frm_popup(l_int_ids(1), "pop_detalleVisita", CStr(l_int_manual))
        l_frm.s_pulsar("ctl_componente$bti_eliminar")
        Assert.Equal(False, Datos.f_obj_valor("SELECT active FROM cnt_visitaFija WHERE id = @p0", l_int_manual))

        ' Ajustar por horómetro (montacargas) y por fecha (aire).
        l_frm = f_frm_popup(l_int_ids(1), "pop_detalleVisita", CStr(l_int_porHoras))
        l_frm.s_fijar("fec_fecha_lectura$txt_fecha", "10/12/2026")
        l_frm.s_fijar("ctl_componente$txt_horometro", "300")
        l_frm.s_fijar("ctl_componente$txt_promedio", "10")
        l_frm.s_pulsar("bti_ajustarCronograma")
        Assert.Equal(10.0, New cnt_contratoEquipo(l_int_ids(2), -1).a_dbl_promedio)
        l_frm = f_frm_popup(l_int_ids(1), "pop_detalleVisita", CStr(l_int_visita))
        Assert.DoesNotContain("fec_fecha_lectura", l_frm.a_str_html)
        l_frm.s_pulsar("bti_ajustarCronograma")
        Assert.DoesNotContain("bti_ajustarCronograma", l_frm.a_str_html)
    End Sub

    <Fact>
    Public Sub TemparioDeTodasLasVisitasTipoDeCatalogoYVisitaConOt()
        Dim l_int_ids As Integer() = f_int_nuevaAfiliacion(True, 7)
        Dim l_int_visita As Integer = f_int_visita(l_int_ids(2), l_int_ids(0), False, 1, #3/1/2027#)
        Dim l_int_otra As Integer = f_int_visita(l_int_ids(2), l_int_ids(0), False, 1, #4/1/2027#)

        ' Texto y tempario de todas las visitas con el mismo tempario, la abierta también.
        Dim l_frm As Formulario = f_frm_popup(l_int_ids(1), "pop_detalleVisita", CStr(l_int_visita))
        l_frm.s_fijar("txt_visitafija", "Revisión general")
        l_frm.s_fijar("ctl_componente$bus_tempario$ddl_valor", "2")
        l_frm.s_marcar("chb_unicavisita", Nothing)
        l_frm.s_pulsar("bti_editarVisita")
        Assert.Equal({2, 2}, {l_int_visita, l_int_otra}.Select(Function(v) New cnt_visitaFija(v, -1).a_int_id_catalogo_tempario).ToArray())

        ' El tipo de catálogo elegido (Insumo) filtra los repuestos; vuelto a blanco (el script de la
        ' página copia "" al campo oculto) los lista todos.
        For Each l_str_tipo As String() In {({"2", "2"}), ({"-1", ""})}
            l_frm.s_fijar("bus_tipoCatalogo$ddl_valor", l_str_tipo(0))
            l_frm.s_fijar("hdi_tipocatalogo", l_str_tipo(1))
            l_frm.s_postback("bus_tipoCatalogo$ddl_valor", "")
            Dim l_str_repuestos As String = Regex.Match(l_frm.a_str_html, "bus_catalogo\$ddl_valor"".*?</select>", RegexOptions.Singleline).Value
            Assert.Contains("Aceite 15W40", l_str_repuestos)
            Assert.Equal(l_str_tipo(1) = "", l_str_repuestos.Contains("Filtro de aire"))
        Next

        ' Con su OT, las búsquedas de repuestos de la visita se dibujan deshabilitadas.
        tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET [id_documento.ot] = 1 WHERE id = @p0", l_int_visita)
        l_frm = f_frm_popup(l_int_ids(1), "pop_detalleVisita", CStr(l_int_visita))
        Assert.Equal(2, Regex.Matches(l_frm.a_str_html, "<select[^>]*bus_(tipoCatalogo|catalogo)\$ddl_valor""[^>]*\sdisabled=").Count)
    End Sub

End Class
