' Shows a contract's active branches in an editable grid with visit and service prices, budget,
' owner name and equipment count, and saves edited prices back row by row. s_enlazar binds the
' grid only when a record id above zero is set, and s_guardar calls it again after saving so the
' grid shows what was stored.
Imports samm_web
Imports samm_controles
Imports capadatos
Partial Class controles_cnt_inc_sucursales
    Inherits samm_controles.Componente

    Public Overrides Sub s_enlazar(ByVal p_id As Integer)
        MyBase.s_enlazar(p_id)

        ' An id of zero or less leaves the grid unbound, so nothing is shown and saving walks no
        ' rows.
        If a_int_idRegistro > 0 Then
            s_enlazarGrilla()
        End If
    End Sub

    Private Sub s_enlazarGrilla()
        Dim baseSucursales As DataTable = samm_datos.cnt_contrato_sucursal.f_dttcnt_contrato_sucursales("id_contrato=" & a_int_idRegistro & " and active=1", "", "id,precioVisita as visita,precioServicio as servicio,id_sucursal,ter_sucursal_sucursal as sucursal,ter_sucursal_sucursal_codigo as codigo,ter_sucursal_id_tercero as id_tercero,presupuesto ", web.f_str_empresaActual("cnt_contrato"))
        ' The filter text carries a group by on the branch, so each returned row holds one branch
        ' id and its count of contract equipment as cantidad.
        Dim baseEquipos As DataTable = samm_datos.cnt_contratoEquipo.f_dttcnt_contratoEquipos("id_contrato=" & a_int_idRegistro & ") group by (equ_equipo_id_sucursal", "equ_equipo_id_sucursal", "count(id_equipo) as cantidad,equ_equipo_id_sucursal as id_sucursal", web.f_str_empresaActual("cnt_contrato"))
        Dim vequ As New DataView(baseEquipos, "", "", DataViewRowState.CurrentRows)

        baseSucursales.Columns.Add("tercero", GetType(String))
        baseSucursales.Columns.Add("numero", GetType(Integer))
        Dim terSuc As samm_datos.ter_tercero
        For Each rw As DataRow In baseSucursales.Rows
            terSuc = New samm_datos.ter_tercero(rw("id_tercero"), web.f_int_usuarioActual)
            rw("tercero") = terSuc.a_str_tercero
            ' Each branch filters the count view by its own id, so a branch with three equipment
            ' rows gets numero 3 and a branch with none gets 0.
            vequ.RowFilter = "id_sucursal=" & rw("id_sucursal")
            If vequ.Count > 0 Then
                rw("numero") = vequ.ToTable.Rows(0).Item("cantidad")
            Else
                rw("numero") = 0
            End If
        Next
        grd_sucursal.DataSource = baseSucursales
        grd_sucursal.DataBind()
        ' Header cell 8 is relabelled only when data rows were bound, which keeps HeaderRow access
        ' off an empty grid.
        If grd_sucursal.Rows.Count > 0 Then
            grd_sucursal.HeaderRow.Cells(8).Text = web.f_str_textoDesdeArchivoRecurso("res_campoGrilla", "cnt_contrato_sucursal_presupuesto")
        End If

    End Sub

    Protected Sub bti_aceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_aceptar.Click
        s_guardar()
    End Sub

    Private Sub s_guardar()
        Dim cnti As samm_datos.cnt_contrato_sucursal
        Dim idUsuario As Integer = f_int_usuarioActual()
        Dim lbl_id As Label
        Dim tbx As TextBox
        Dim l_str_error As String = ""
        For Each rw As GridViewRow In grd_sucursal.Rows
            lbl_id = rw.FindControl("lbl_id")
            cnti = New samm_datos.cnt_contrato_sucursal(lbl_id.Text, idUsuario)
            tbx = rw.FindControl("txt_visita")
            ' Text box values go straight into the numeric properties by implicit conversion, so
            ' text that cannot convert throws instead of joining the error list.
            cnti.a_dbl_precioVisita = tbx.Text
            tbx = rw.FindControl("txt_servicio")
            cnti.a_dbl_precioServicio = tbx.Text
            tbx = rw.FindControl("txt_presupuesto")
            cnti.a_dbl_presupuesto = tbx.Text
            ' Error texts from each row's update are appended without a separator and shown
            ' together once every row has been tried.
            l_str_error &= cnti.f_strActualizar()
        Next
        ' Rebinding shows the stored values after saving; a failed row shows its error.
        s_enlazar(a_int_idRegistro)
        If l_str_error <> "" Then lbl_mensaje.Text = Resources.res_mensajes.errorGuardar & ": " & l_str_error
    End Sub

    Protected Sub grd_sucursal_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grd_sucursal.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Clicking cells 2 to 4 posts back a Select command for that row's index.
            e.Row.Cells(2).Attributes("OnClick") = Page.ClientScript.GetPostBackClientHyperlink(grd_sucursal, "Select$" & e.Row.RowIndex)
            e.Row.Cells(3).Attributes("OnClick") = Page.ClientScript.GetPostBackClientHyperlink(grd_sucursal, "Select$" & e.Row.RowIndex)
            e.Row.Cells(4).Attributes("OnClick") = Page.ClientScript.GetPostBackClientHyperlink(grd_sucursal, "Select$" & e.Row.RowIndex)
            Dim tbx As TextBox = e.Row.FindControl("txt_visita")
            ' Keypress filtering through pulsaNumero uses the current culture's currency decimal
            ' separator, and only the visit and service boxes get it.
            tbx.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "');"
            tbx = e.Row.FindControl("txt_servicio")
            tbx.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "');"
        End If
    End Sub

End Class
