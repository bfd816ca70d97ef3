Imports System.Text.RegularExpressions
Imports capadatos.samm_datos
Imports Xunit

''' <summary>
''' El marco de los controles en el formulario del contrato: el popup, la grilla y la búsqueda.
''' </summary>
Public Class PruebasMarco

    Public Sub New()
        Datos.s_preparar()
    End Sub

    ''' <summary>
    ''' Valores de las opciones de la lista cuyo nombre termina en el dado.
    ''' </summary>
    Private Shared Function f_lst_opciones(ByVal p_frm As Formulario, ByVal p_str_fin As String) As List(Of String)
        Dim l_str_lista As String = Regex.Match(p_frm.a_str_html, "<select name=""[^""]*" & Regex.Escape(p_str_fin) & """.*?</select>", RegexOptions.Singleline).Value
        Return Regex.Matches(l_str_lista, "value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).OrderBy(Function(v) v).ToList()
    End Function

    <Fact>
    Public Sub PopupRehaceSuControlEntrePostbacksYAvisaAlAceptar()
        Dim l_str_pago As String = "Pago marco " & Date.Now.Ticks
        ' El contrato 2 no tiene pagos: el que se cree es el de esta prueba.
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=2&control=cnt/pop_contratoPagos.ascx&parametro=2")
        l_frm.s_fijar("pop_popup$ctl_componente$txt_pagosContrato", l_str_pago)
        ' Un postback ajeno al popup: el control se crea de nuevo con su estado (el contrato 2).
        l_frm.s_pulsar("inc_pagos$bti_actualizar")
        Assert.Equal(l_str_pago, l_frm.f_str_campo("pop_popup$ctl_componente$txt_pagosContrato"))
        l_frm.s_fijar("pop_popup$ctl_componente$fec_fecha_ff$txt_fecha", "15/03/2026")
        l_frm.s_fijar("pop_popup$ctl_componente$txt_valor", "1500")
        l_frm.s_pulsar("pop_popup$ctl_componente$bti_aceptar")
        ' El popup se cerró y su aceptar refrescó la grilla de pagos del contrato 2.
        Assert.DoesNotContain("pop_popup$ctl_componente", l_frm.a_str_html)
        Assert.Contains(l_str_pago, l_frm.a_str_html)
        tablas.f_lng_ejecutar("UPDATE cnt_pagosContrato SET active = 0 WHERE pagosContrato = @p0", l_str_pago)
    End Sub

    <Fact>
    Public Sub GrillaDaElIdDeLaFilaElegidaYNingunoTrasLimpiarla()
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=1")
        Dim l_str_grilla As String = Regex.Match(l_frm.a_str_html, "id=""inc_pagos_gri_pagos_grd_datos"".*?</table>", RegexOptions.Singleline).Value
        Dim l_lst_filas As List(Of String) = Regex.Matches(l_str_grilla, "Select\$\d+.*?</tr>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(m) m.Value).ToList()
        Dim l_int_fila As Integer = l_lst_filas.FindIndex(Function(f) f.Contains("Pago primer semestre"))
        l_frm.s_postback("inc_pagos$gri_pagos$grd_datos", "Select$" & l_int_fila)
        ' Editar abre el popup con el id de la fila elegida.
        l_frm.s_pulsar("inc_pagos$bti_editar")
        Assert.Equal("Pago primer semestre", l_frm.f_str_campo("pop_popup$ctl_componente$txt_pagosContrato"))
        l_frm.s_postback("pop_popup$lnk_cerrar", "")
        Assert.DoesNotContain("pop_popup$ctl_componente", l_frm.a_str_html)
        ' Actualizar deja la grilla sin fila elegida (-1): editar ya no abre nada.
        l_frm.s_pulsar("inc_pagos$bti_actualizar")
        l_frm.s_pulsar("inc_pagos$bti_editar")
        Assert.DoesNotContain("pop_popup$ctl_componente", l_frm.a_str_html)
    End Sub

    <Fact>
    Public Sub BusquedaFiltraSinLaMarcaYSinEleccionDaMenosUno()
        ' El filtro de equipos de las visitas termina en **/**contrato**/**: el contrato 2 solo tiene el equipo 2.
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=2")
        Assert.Equal({"-1", "2"}, f_lst_opciones(l_frm, "inc_visitas$bus_equipo$ddl_valor"))
        Assert.Equal("-1", l_frm.f_str_campo("inc_visitas$bus_equipo$ddl_valor"))
    End Sub

    <Fact>
    Public Sub BotonDeImagenCorreSuScriptYValidaSinEnviarPorSuCuenta()
        ' Pedida por un navegador con script, la página valida en el cliente. Nueva visita de un aire
        ' (sin horómetro): pop_crearVisita agrega al clic de guardar su script, que enciende la fecha.
        Dim l_frm As New Formulario("forms/cnt/cnt_contrato.aspx?id=1", c_str_navegador)
        l_frm.s_pulsar("inc_visitas$bti_nuevo")
        l_frm.s_fijar("ctl_componente$bus_equipo$ddl_valor", "2")
        l_frm.s_postback("ctl_componente$bus_equipo$ddl_valor", "")
        Dim l_str_boton As String = Regex.Match(l_frm.a_str_html, "<input[^>]*id=""pop_popup_ctl_componente_bti_guardar""[^>]*>").Value
        ' Un solo onclick: el script del código y luego la validación, que no envía (clientSubmit false):
        ' envía el botón mismo, y el onsubmit de la página lo detiene si la validación falló.
        Assert.Equal(1, Regex.Matches(l_str_boton, "\sonclick=").Count)
        Assert.Matches("onclick=""ValidatorEnable\([^""]*\);javascript:WebForm_DoPostback\(&quot;pop_popup\$ctl_componente\$bti_guardar&quot;,&quot;&quot;,null,false,true,false,false,&quot;&quot;\)""", l_str_boton)
        Assert.Contains("onsubmit=""javascript:return window.WebForm_OnSubmit();""", l_frm.a_str_html)
    End Sub

End Class
