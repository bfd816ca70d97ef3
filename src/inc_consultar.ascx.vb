' Lists the contracts that include the piece of equipment chosen in a selector. The record id
' arrives as a text parameter, and the selector is bound at that point. On the button click, the
' contract-equipment rows for that equipment are loaded. Each row is then completed from its
' contract with the third party, service type, contract type and a link to the contract form. The
' grid shows the rows, and a message says whether any were found.
Imports System.Data
Imports samm_web.web
Imports samm_controles
Partial Class controles_cnt_pop_consultar
    Inherits Componente

    Public Overrides Sub s_establecerParametro(p_str As String)
        MyBase.s_establecerParametro(p_str)
        ' The parameter is converted to an integer and kept as the record id, and then the
        ' equipment selector is bound.
        Me.a_int_idRegistro = CType(p_str, Integer)
        Call bus_equipo.s_enlazar()
    End Sub

    Protected Sub bti_guardar_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles bti_guardar.Click
        s_buscarEquipo(bus_equipo.ValorSeleccionado)
    End Sub

    Private Sub s_buscarEquipo(p_int_idEquipo As Integer)
        Dim t_dttEquipos As DataTable
        Dim t_dtrEquipo As DataRow
        Dim t_dtt_contrato As DataTable

        ' The select list adds four empty columns that the loop below fills for each row.
        t_dttEquipos = capadatos.samm_datos.cnt_contratoEquipo.f_dttcnt_contratoEquipos("id_equipo=" & p_int_idEquipo, "id_contrato", "id,id_contrato,cnt_contrato_contrato,cnt_contrato_numero , cnt_contrato_fechaInicio_ff , cnt_contrato_fechaFin_ff , '' as ter_tercero_tercero, '' as gen_tipoServicio_tipoServicio, '' as cnt_tipoContrato_tipoContrato, '' as lnk", f_str_empresaActual)
        For Each t_dtrEquipo In t_dttEquipos.Rows
            'llenamos los datos adicionales
            t_dtt_contrato = capadatos.samm_datos.cnt_contrato.f_dttcnt_contratos("id=" & t_dtrEquipo("id_contrato"), "", "id,ter_tercero_tercero as tercero, gen_tipoServicio_tipoServicio as tipoServicio, cnt_tipoContrato_tipoContrato as tipoContrato", f_str_empresaActual())
            t_dtrEquipo("ter_tercero_tercero") = t_dtt_contrato.Rows(0).Item("tercero")
            t_dtrEquipo("gen_tipoServicio_tipoServicio") = t_dtt_contrato.Rows(0).Item("tipoServicio")
            t_dtrEquipo("cnt_tipoContrato_tipoContrato") = t_dtt_contrato.Rows(0).Item("tipoContrato")
            ' The link joins the site root with the contract id, for example id_contrato 12 gives
            ' "/forms/cnt/cnt_contrato.aspx?id=12" after the site root.
            t_dtrEquipo("lnk") = f_str_sitioWeb() & "/forms/cnt/cnt_contrato.aspx?id=" & t_dtrEquipo("id_contrato")

        Next

        Me.grv_contratos.DataSource = t_dttEquipos
        Me.grv_contratos.DataBind()

        ' The message text and its style depend on whether any contract holds the equipment.
        If t_dttEquipos.Rows.Count > 0 Then
            Me.lbl_mensaje.Text = Resources.res_mensajes.equipoEnContrato
            Me.lbl_mensaje.CssClass = "lbl"
        Else
            Me.lbl_mensaje.Text = Resources.res_mensajes.equipoNoContrato
            Me.lbl_mensaje.CssClass = "lbl_mensaje"
        End If
    End Sub
End Class
