' Popup form that creates or edits one payment of a contract. The host passes a parameter string
' to s_establecerParametro, which sets the labels and validation and splits out the contract id
' and the payment id. For an existing payment it also loads the fields. The payment id is kept in
' ViewState so it survives until the accept click posts back. On accept, s_guardarFormulario
' inserts when the id is 0 and updates otherwise. It throws on a non-empty result; otherwise the
' host is notified through OnAceptar.
Imports samm_logica
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class controles_cnt_pop_contratoPagos
    Inherits Componente

#Region "Propiedades"
    ''' <summary>
    ''' Backed by ViewState so the value set on the opening request is still there on postback; an
    ''' unset entry converts to 0.
    ''' </summary>
    Public Property a_int_idPagoContrato() As Integer
        Get
            Return ViewState("a_int_idPagoContrato")
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_idPagoContrato") = value
        End Set
    End Property
#End Region

#Region "Métodos Predeterminados"
    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        MyBase.s_establecerParametro(p_str)
        s_inicializarControles()
        ' For "12|7" the contract id is 12 and payment 7 is loaded into the fields; for "12" the
        ' contract id is 12 and the payment id 0 marks a new payment.
        If p_str.Contains("|") Then
            a_int_idRegistro = p_str.Split("|")(0)
            a_int_idPagoContrato = p_str.Split("|")(1)
            s_enlazarPago(a_int_idPagoContrato)
        Else
            a_int_idRegistro = p_str
            a_int_idPagoContrato = 0
        End If
    End Sub

    Private Sub s_inicializarControles()
        Me.lbl_pagosContrato.Text = Resources.res_metadata.cnt_pagoscontrato_pagoscontrato
        Me.lbl_fecha_ff.Text = Resources.res_metadata.cnt_pagoscontrato_fecha_ff
        Me.lbl_valor.Text = Resources.res_metadata.cnt_pagoscontrato_valor

        ftb_valor.ValidChars = Aplicacion.f_str_validarCaracteres()
        ' The keypress script is attached only when the valid-character set is exactly a comma.
        If (ftb_valor.ValidChars = ",") Then
            txt_valor.Attributes("onkeypress") = "javascript:pulsaNumero(event,this.id);"
        End If

        vlsFormulario.HeaderText = Resources.res_mensajes.camposObligatorios
    End Sub

    Private Sub s_enlazarPago(ByVal p_int_idRegistro As Integer)
        If p_int_idRegistro > 0 Then
            Dim oca_contratoPagos As New capadatos.samm_datos.cnt_pagosContrato(p_int_idRegistro, samm_web.web.f_int_usuarioActual())
            txt_pagosContrato.Text = oca_contratoPagos.a_str_pagosContrato
            fec_fecha_ff.FechaSeleccionada = oca_contratoPagos.a_dat_fecha_ff
            ' The value is shown with the current culture's currency format.
            txt_valor.Text = String.Format("{0:C}", oca_contratoPagos.a_dbl_valor)
        End If
    End Sub

    Public Sub s_guardarFormulario()
        Dim oca_contratoPagos As New capadatos.samm_datos.cnt_pagosContrato(Me.a_int_idPagoContrato, samm_web.web.f_int_usuarioActual())
        Dim str_resultado As String = ""

        oca_contratoPagos.a_str_pagosContrato = txt_pagosContrato.Text
        oca_contratoPagos.a_dat_fecha_ff = fec_fecha_ff.FechaSeleccionada
        oca_contratoPagos.a_dbl_valor = txt_valor.Text
        oca_contratoPagos.a_int_id_contrato = a_int_idRegistro

        ' An id of 0 means no payment was loaded, so a new row is inserted under the current
        ' license and company.
        If (Me.a_int_idPagoContrato = 0) Then
            str_resultado = oca_contratoPagos.f_strInsertar(samm_web.web.f_str_licencia(True), samm_web.web.f_str_empresaActual(), Nothing)
        Else
            str_resultado = oca_contratoPagos.f_strActualizar(Nothing)
        End If

        ' An empty result means success; otherwise the exception stops the click handler before
        ' OnAceptar runs.
        If (str_resultado <> "") Then
            Throw New Exception(Resources.res_mensajes.errorGuardar & str_resultado)
        End If
    End Sub
#End Region

#Region "Métodos"

#End Region

#Region "Eventos"

    Protected Sub bti_aceptar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bti_aceptar.Click
        s_guardarFormulario()
        ' Tells the host that a payment was saved, passing the command name "pago".
        MyBase.OnAceptar(New CommandEventArgs("pago", True))
    End Sub

#End Region

End Class
