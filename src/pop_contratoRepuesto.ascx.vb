' Edits one catalog entry of a contract inside a popup. s_establecerParametro receives either a
' contract id or "contractId|entryId", prepares the input controls, and loads the existing entry
' when one is given. The entry id is kept in ViewState across postbacks, so the save handler knows
' whether to insert (id 0) or update. On a successful save, the control raises OnAceptar so its
' host can react.
Imports capadatos

Partial Class controles_cnt_pop_contratoRepuesto
    Inherits Componente

#Region "Eventos"


    ''' <summary>
    ''' The entry id lives in ViewState so it is still there on the save postback. A value of 0
    ''' means a new entry.
    ''' </summary>
    Public Property a_int_idContrato_Repuesto As Integer
        Get
            ' An unset key yields Nothing, which the Integer getter returns as 0, meaning insert
            ' mode.
            Return ViewState("a_int_idContrato_Repuesto")
        End Get
        Set(ByVal Value As Integer)
            ViewState("a_int_idContrato_Repuesto") = Value
        End Set
    End Property


#End Region

#Region "Metodos"

    Public Overrides Sub s_establecerParametro(p_str As String)
        MyBase.s_establecerParametro(p_str)
        ' Controls are prepared first, so bus_repuesto is already bound when s_enlazarRepuesto
        ' sets its selected value.
        s_inicializarControles()
        ' "12|40" sets contract 12 and entry 40 and loads its fields. "12" sets contract 12 and
        ' entry 0. A non-numeric part makes CInt throw.
        If p_str.Contains("|") Then
            a_int_idRegistro = CInt(p_str.Split("|"c)(0))
            a_int_idContrato_Repuesto = CInt(p_str.Split("|"c)(1))
            s_enlazarRepuesto()
        Else
            a_int_idRegistro = CInt(p_str)
            a_int_idContrato_Repuesto = 0
        End If

    End Sub

    Private Sub s_inicializarControles()
        ' Key handlers pass the current culture's currency decimal separator to the client-side
        ' pulsaNumero check. The onkeyup handlers pass the three client ids to calcularSaldo.
        txt_cantidad.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "');"
        txt_consumida.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "');"
        txt_precioVenta.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "');"
        bus_repuesto.s_enlazar()
        txt_cantidad.Attributes("onkeyup") = "javascript:calcularSaldo('" & txt_cantidad.ClientID & "','" & txt_consumida.ClientID & "','" & txt_saldo.ClientID & "')"
        txt_consumida.Attributes("onkeyup") = "javascript:calcularSaldo('" & txt_cantidad.ClientID & "','" & txt_consumida.ClientID & "','" & txt_saldo.ClientID & "')"
    End Sub

    Private Sub s_enlazarRepuesto()
        Dim rep = New samm_datos.cnt_contrato_catalogo(a_int_idContrato_Repuesto, samm_web.web.f_int_usuarioActual())
        bus_repuesto.ValorSeleccionado = rep.a_int_id_catalogo
        ' The "F" format gives fixed-point text with two decimals in the current culture, so 3.5
        ' shows as "3.50".
        txt_saldo.Text = String.Format("{0:F}", rep.a_dbl_saldo)
        txt_cantidad.Text = String.Format("{0:F}", rep.a_dbl_incluida)
        txt_consumida.Text = String.Format("{0:F}", rep.a_dbl_consumida)
        txt_precioVenta.Text = String.Format("{0:C}", rep.a_dbl_precioVenta)
        txt_notas.Text = rep.a_str_notas
    End Sub

    Protected Sub bti_guardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_guardar.Click
        Dim rep = New samm_datos.cnt_contrato_catalogo(samm_web.web.f_int_usuarioActual())
        rep.a_int_id = a_int_idContrato_Repuesto
        ' CDbl parses with the current culture, and an empty box throws before any save.
        rep.a_dbl_consumida = CDbl(txt_consumida.Text)
        rep.a_dbl_incluida = CDbl(txt_cantidad.Text)
        rep.a_dbl_precioVenta = CDbl(txt_precioVenta.Text)
        ' Saldo is recomputed on the server rather than read from txt_saldo. For example, 10
        ' included minus 3.5 consumed gives 6.5.
        rep.a_dbl_saldo = rep.a_dbl_incluida - rep.a_dbl_consumida
        rep.a_str_notas = txt_notas.Text
        rep.a_int_id_catalogo = bus_repuesto.ValorSeleccionado
        rep.a_int_id_contrato = a_int_idRegistro
        Dim l_str_error As String
        ' Entry id 0 inserts under the current license and company. Any other id updates that
        ' entry.
        If a_int_idContrato_Repuesto = 0 Then
            l_str_error = rep.f_strInsertar(samm_web.web.f_str_licencia(True), samm_web.web.f_str_empresaActual("cnt_contrato"), Nothing)
        Else
            l_str_error = rep.f_strActualizar(Nothing)
        End If
        ' A failed save keeps the popup open with its error.
        If l_str_error <> "" Then
            lbl_mensaje.Text = Resources.res_mensajes.errorGuardar & ": " & l_str_error
            Exit Sub
        End If


        ' Reached only on success, this signals acceptance with the command name "guardar".
        MyBase.OnAceptar(Me, New Web.UI.WebControls.CommandEventArgs("guardar", True))
    End Sub


#End Region

End Class
