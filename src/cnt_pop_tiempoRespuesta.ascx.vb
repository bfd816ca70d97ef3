' Edits one response-time record tied to a contract. The host calls s_establecerParametro with
' "contractId|responseTimeId" to edit or a bare contract id to add; selectors are reset and, when
' editing, filled from the stored record. The response-time id lives in ViewState so it survives
' postbacks, and on save zero means insert, otherwise update, after which the host is notified
' through OnAceptar.
Imports samm_web.web
Imports capadatos.samm_datos
Partial Class controles_cnt_pop_tiempoRespuesta
    Inherits Componente

    Property a_int_idTiempoRespuesta() As Integer
        Get
            ' Before anything is stored this yields 0, which the save handler treats as a new
            ' record.
            Return ViewState("a_int_idTiempoRespuesta")
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idTiempoRespuesta") = Value
        End Set
    End Property

    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        MyBase.s_establecerParametro(p_str)
        s_inicializarControles()
        ' For example "12|7" sets contract 12 and response time 7 and then loads record 7.
        If p_str.Contains("|") Then
            a_int_idRegistro = CInt(p_str.Split("|")(0))
            a_int_idTiempoRespuesta = CInt(p_str.Split("|")(1))

            s_enlazarRespuesta()
        Else
            'Operacion para adicionar una respuesta
            a_int_idRegistro = CInt(p_str)
            a_int_idTiempoRespuesta = 0

        End If
    End Sub

    Private Sub s_inicializarControles()
       ' Passes the current culture's currency decimal separator to the client-side pulsaNumero
       ' handler.
       txt_tiempo.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,true,'" & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator & "');"
        'cargar la prioridad
        bus_prioridad.a_str_filtros = "id_tipodocumento=" & doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT
        ' The lists are bound here, before s_enlazarRespuesta sets their selected values.
        bus_estrategia.s_enlazar()
        bus_prioridad.s_enlazar()


    End Sub
    Private Sub s_enlazarRespuesta()
        Dim lcnt_tiempoRespuesta As cnt_tiempoRespuesta
        
        'Obtener el registro que se va a editar
        lcnt_tiempoRespuesta = New cnt_tiempoRespuesta(a_int_idTiempoRespuesta, f_int_usuarioActual())

        bus_estrategia.ValorSeleccionado = lcnt_tiempoRespuesta.a_int_id_estrategiaPrioridad
        bus_prioridad.ValorSeleccionado = lcnt_tiempoRespuesta.a_int_id_prioridadDocumento

        ' The "F" format adds the culture's default decimals, so 8 is shown as "8.00" or "8,00".
        txt_tiempo.Text = String.Format("{0:F}", lcnt_tiempoRespuesta.a_int_tiempoLimite)
    End Sub
    Protected Sub bti_guardar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_guardar.Click
        Dim lcnt_tiempoRespuesta As cnt_tiempoRespuesta
        lcnt_tiempoRespuesta = New cnt_tiempoRespuesta(a_int_idTiempoRespuesta, f_int_usuarioActual())
        ' CInt parses with the current culture and rounds, so "8.00" saves as 8; empty or
        ' non-numeric text throws here.
        lcnt_tiempoRespuesta.a_int_tiempoLimite = CInt(txt_tiempo.Text)
        lcnt_tiempoRespuesta.a_int_id_contrato = Me.a_int_idRegistro
        lcnt_tiempoRespuesta.a_int_id_estrategiaPrioridad = bus_estrategia.ValorSeleccionado
        lcnt_tiempoRespuesta.a_int_id_prioridadDocumento = bus_prioridad.ValorSeleccionado

        If a_int_idTiempoRespuesta = 0 Then
            lcnt_tiempoRespuesta.f_strInsertar(f_str_licencia(True), f_str_empresaActual("cnt_contrato"), Nothing)
        Else
            lcnt_tiempoRespuesta.f_strActualizar(Nothing)
        End If
        OnAceptar(Me, New System.Web.UI.WebControls.CommandEventArgs("guardar", True))
    End Sub
End Class
