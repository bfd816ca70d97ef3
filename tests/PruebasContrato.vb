Imports System.Text.RegularExpressions
Imports capadatos.samm_datos
Imports Xunit

''' <summary>
''' Las pestañas simples del formulario del contrato, como las usa una persona; cada prueba
''' trabaja sobre un contrato propio, nuevo y vacío.
''' </summary>
Public Class PruebasContrato

    ''' <summary>
    ''' Prepares the shared test data before each test; each test then inserts its own contract.
    ''' </summary>
    Public Sub New()
        Datos.s_preparar()
    End Sub

    ''' <summary>
    ''' Contrato nuevo sin configuración; devuelve su id.
    ''' </summary>
    Private Shared Function f_int_contrato() As Integer
        ' Ticks make the contract number unique, and the two-year span leaves room for the dated
        ' rows the tests add. The converted result is used as the new contract's id.
        Return CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contrato (eid, contrato, numero, fechaInicio_ff, fechaFin_ff, id_tercero) VALUES ('1', 'Contrato de prueba', @p0, '2026-01-01', '2027-12-31', 1)", "PRU-" & Date.Now.Ticks))
    End Function

    ''' <summary>
    ''' Formulario del contrato dado.
    ''' </summary>
    Private Shared Function f_frm_abrir(ByVal p_int_contrato As Integer) As Formulario
        Return New Formulario("forms/cnt/cnt_contrato.aspx?id=" & p_int_contrato)
    End Function

    ''' <summary>
    ''' HTML de la tabla de la grilla con ese id de cliente.
    ''' </summary>
    Private Shared Function f_str_grilla(ByVal p_frm As Formulario, ByVal p_str_id As String) As String
        ' The lazy .*? with Singleline spans line breaks and stops at the first </table> after the
        ' grid's id. Match.Value is an empty string when the grid is not on the page.
        Return Regex.Match(p_frm.a_str_html, "id=""" & p_str_id & "_grd_datos"".*?</table>", RegexOptions.Singleline).Value
    End Function

    <Fact>
    Public Sub ConfiguracionMarcaObligatoriosTomaElSubtipoPreferidoYGuarda()
        Dim l_int_contrato As Integer = f_int_contrato()
        Dim l_frm As Formulario = f_frm_abrir(l_int_contrato)
        ' Cada etiqueta lleva el estilo que dice su fila de gen_campoRequerido (tipo de documento 2).
        For Each l_str_columna As String In {"id_subtipoDocumento", "id_estadoTipoDocumento", "id_tipoServicio", "id_usuario_coordinador", "id_departamentoSolicitud"}
            ' The expected style comes from the same table row per column, so the check holds
            ' whatever each column's required flag is.
            Dim l_bol_requerido As Boolean = CBool(Datos.f_obj_valor("SELECT requerido FROM gen_campoRequerido WHERE active = 1 AND id_tipoDocumento = 2 AND columna = @p0", l_str_columna))
            Assert.Contains("id=""inc_configuracion_lbl_" & l_str_columna & """ class=""" & If(l_bol_requerido, "lblobligatorio", "lbl") & """", l_frm.a_str_html)
        Next
        ' El contrato no tiene subtipo: llega el preferido del usuario (seg_preferencia cnt_subtipoDocumento).
        Assert.Equal(Datos.f_obj_valor("SELECT valor FROM seg_preferencia WHERE id_usuario = 1 AND clave = 'cnt_subtipoDocumento'"), l_frm.f_str_campo("bus_subtipoDocumento$ddl_valor"))
        ' Sets department 3 and accepts the configuration. The subtype is left as preselected, so
        ' the save shows whether the preferred value is stored.
        l_frm.s_fijar("bus_departamentoSolicitud$ddl_valor", "3")
        l_frm.s_pulsar("inc_configuracion$bti_aceptar")
        ' Reloading from the database checks what was stored, not what the page shows.
        Dim l_obj_contrato As New cnt_contrato(l_int_contrato, 1)
        Assert.Equal(CInt(l_frm.f_str_campo("bus_subtipoDocumento$ddl_valor")), l_obj_contrato.a_int_id_subtipoDocumento)
        Assert.Equal(3, l_obj_contrato.a_int_id_departamentoSolicitud)
    End Sub

    <Fact>
    Public Sub TiempoDeRespuestaSeCreaEditaYEliminaDesdeLaConfiguracion()
        Dim l_frm As Formulario = f_frm_abrir(f_int_contrato())
        ' El primer clic tras abrir ya responde (el control cargado dinámicamente guarda su ID).
        l_frm.s_pulsar("tiemposRespuesta$bti_nuevo")
        ' Priority 1 appears as Alta in the grid, and the time entered is 12.
        l_frm.s_fijar("bus_prioridad$ddl_valor", "1")
        l_frm.s_fijar("bus_estrategia$ddl_valor", "2")
        l_frm.s_fijar("txt_tiempo", "12")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        ' The grid is refreshed with its update button before it is read.
        l_frm.s_pulsar("tiemposRespuesta$bti_actualizar")
        ' Assert.Matches takes a regular expression; the row must show the priority, the time and
        ' a unit beginning "Horas h".
        Assert.Matches("<td>Alta</td><td>12</td><td>Horas h", f_str_grilla(l_frm, "inc_configuracion_tiemposRespuesta_gri_repuestos"))
        ' La fila elegida sobrevive a que la configuración vuelva a enlazar sus pestañas en cada carga.
        l_frm.s_postback("inc_configuracion$tiemposRespuesta$gri_repuestos$grd_datos", "Select$0")
        l_frm.s_pulsar("tiemposRespuesta$bti_editar")
        ' The edit popup shows the stored time formatted like (12).ToString("F"): fixed-point with
        ' two decimals in the current culture.
        Assert.Equal((12).ToString("F"), l_frm.f_str_campo("txt_tiempo"))
        l_frm.s_fijar("txt_tiempo", "6")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        l_frm.s_pulsar("tiemposRespuesta$bti_actualizar")
        Assert.Contains("<td>Alta</td><td>6</td>", f_str_grilla(l_frm, "inc_configuracion_tiemposRespuesta_gri_repuestos"))
        l_frm.s_postback("inc_configuracion$tiemposRespuesta$gri_repuestos$grd_datos", "Select$0")
        l_frm.s_pulsar("tiemposRespuesta$bti_eliminar")
        ' The contract had only this row, so no Select$0 link remains in the grid after the
        ' delete.
        Assert.DoesNotContain("Select$0", f_str_grilla(l_frm, "inc_configuracion_tiemposRespuesta_gri_repuestos"))
    End Sub

    <Fact>
    Public Sub TipoDeServicioSinListaDePreciosSeRechazaYConListaSeGuarda()
        Dim l_frm As Formulario = f_frm_abrir(f_int_contrato())
        l_frm.s_pulsar("tiposServicio$bti_nuevo")
        ' Service 3 is saved first without a price list.
        l_frm.s_fijar("bus_servicio$ddl_valor", "3")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        ' Sin lista: el aviso noListaPrecio y el popup sigue abierto.
        Assert.Contains(">" & samm_web.web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noListaPrecio") & "<", l_frm.a_str_html)
        ' With list 2 chosen, the save goes through and the popup disappears from the page.
        l_frm.s_fijar("bus_lista$ddl_valor", "2")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        Assert.DoesNotContain("pop_popup$ctl_componente", l_frm.a_str_html)
        l_frm.s_pulsar("tiposServicio$bti_actualizar")
        ' The grid writes accented text as HTML entities, so the expected row uses &#243;.
        Assert.Contains("<td>Instalaci&#243;n</td><td>0</td><td>0</td><td>Lista preferencial</td><td>10</td>", f_str_grilla(l_frm, "inc_configuracion_tiposServicio_gri_repuestos"))
    End Sub

    <Fact>
    Public Sub PagoSeMuestraEnMonedaYSeGuardaDeNuevoComoNumero()
        Dim l_int_contrato As Integer = f_int_contrato()
        Dim l_frm As Formulario = f_frm_abrir(l_int_contrato)
        l_frm.s_pulsar("inc_pagos$bti_nuevo")
        l_frm.s_fijar("txt_pagosContrato", "Anticipo de prueba")
        l_frm.s_fijar("ctl_componente$fec_fecha_ff$txt_fecha", "20/02/2026")
        ' The value is typed with a decimal comma, and the grid shows it back the same way.
        l_frm.s_fijar("txt_valor", "1500000,5")
        l_frm.s_pulsar("ctl_componente$bti_aceptar")
        ' El aceptar del popup refresca la lista de pagos.
        Assert.Contains("<td>Anticipo de prueba</td><td>1500000,5</td><td>20/02/2026", f_str_grilla(l_frm, "inc_pagos_gri_pagos"))
        l_frm.s_postback("inc_pagos$gri_pagos$grd_datos", "Select$0")
        l_frm.s_pulsar("inc_pagos$bti_editar")
        ' Editing formats the value as currency, with dots as thousands separators and two
        ' decimals.
        Assert.Equal("$1.500.000,50", l_frm.f_str_campo("txt_valor"))
        ' Accepting the formatted text unchanged must parse it back: the stored value stays
        ' 1500000.5.
        l_frm.s_pulsar("ctl_componente$bti_aceptar")
        Assert.Equal(1500000.5, CDbl(Datos.f_obj_valor("SELECT valor FROM cnt_pagosContrato WHERE id_contrato = @p0", l_int_contrato)))
        ' Eliminar lo desactiva y sale de la lista.
        l_frm.s_postback("inc_pagos$gri_pagos$grd_datos", "Select$0")
        l_frm.s_pulsar("inc_pagos$bti_eliminar")
        Assert.DoesNotContain("Select$0", f_str_grilla(l_frm, "inc_pagos_gri_pagos"))
    End Sub

    <Fact>
    Public Sub RepuestoGuardaElSaldoIncluidaMenosConsumida()
        Dim l_int_contrato As Integer = f_int_contrato()
        Dim l_frm As Formulario = f_frm_abrir(l_int_contrato)
        l_frm.s_pulsar("inc_repuestos$bti_nuevo")
        ' El saldo también se calcula en la página al teclear las cantidades.
        Assert.Contains("calcularSaldo(&#39;pop_popup_ctl_componente_txt_cantidad&#39;", l_frm.a_str_html)
        l_frm.s_fijar("bus_repuesto$ddl_valor", "3")
        l_frm.s_fijar("txt_cantidad", "10")
        l_frm.s_fijar("txt_consumida", "2,5")
        ' The typed saldo of 99 is ignored. The stored balance is included minus consumed, 10 −
        ' 2,5 = 7,5, both in the grid and in the table.
        l_frm.s_fijar("txt_saldo", "99")
        l_frm.s_fijar("txt_precioVenta", "72000")
        l_frm.s_fijar("txt_notas", "Correas")
        l_frm.s_pulsar("ctl_componente$bti_guardar")
        l_frm.s_pulsar("inc_repuestos$bti_actualizar")
        Assert.Contains("<td>10</td><td>2,5</td><td>7,5</td><td>72000</td><td>Correas</td>", f_str_grilla(l_frm, "inc_repuestos_gri_repuestos"))
        Assert.Equal(7.5, CDbl(Datos.f_obj_valor("SELECT saldo FROM cnt_contrato_catalogo WHERE id_contrato = @p0", l_int_contrato)))
        ' Eliminar lo desactiva y sale de la lista.
        l_frm.s_postback("inc_repuestos$gri_repuestos$grd_datos", "Select$0")
        l_frm.s_pulsar("inc_repuestos$bti_eliminar")
        Assert.DoesNotContain("Select$0", f_str_grilla(l_frm, "inc_repuestos_gri_repuestos"))
    End Sub

    <Fact>
    Public Sub SucursalGuardaLosPreciosYElPresupuestoEditadosEnLaGrilla()
        Dim l_int_contrato As Integer = f_int_contrato()
        ' The branch link starts with a visit price of 100, a service price of 200 and a budget of
        ' 3000. Only the visit price and the budget are edited below.
        Dim l_int_sucursal As Integer = CInt(tablas.f_lng_ejecutar("INSERT INTO cnt_contrato_sucursal (eid, id_contrato, id_sucursal, precioVisita, precioServicio, presupuesto) VALUES ('1', @p0, 4, 100, 200, 3000)", l_int_contrato))
        Dim l_frm As Formulario = f_frm_abrir(l_int_contrato)
        ' The budget column header text comes from the res_campoGrilla resource.
        Assert.Contains(">" & samm_web.web.f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cnt_contrato_sucursal_presupuesto") & "</th>", l_frm.a_str_html)
        ' The first row's cell carries the Select$0 postback, and the value after the branch name
        ' is shown as 0.
        Assert.Contains("<td OnClick=""javascript:__doPostBack(&#39;inc_sucursales$grd_sucursal&#39;,&#39;Select$0&#39;)"">Servicios T&#233;cnicos del Norte Ltda.</td><td>0</td>", l_frm.a_str_html)
        ' ctl02 names the grid's first data row here; both values use a decimal comma.
        l_frm.s_fijar("grd_sucursal$ctl02$txt_visita", "150,5")
        l_frm.s_fijar("grd_sucursal$ctl02$txt_presupuesto", "4500,5")
        l_frm.s_pulsar("inc_sucursales$bti_aceptar")
        Dim l_obj_sucursal As New cnt_contrato_sucursal(l_int_sucursal, 1)
        Assert.Equal(150.5, l_obj_sucursal.a_dbl_precioVisita)
        ' The service price is not edited and keeps its inserted value of 200.
        Assert.Equal(200.0, l_obj_sucursal.a_dbl_precioServicio)
        Assert.Equal(4500.5, l_obj_sucursal.a_dbl_presupuesto)
    End Sub

End Class
