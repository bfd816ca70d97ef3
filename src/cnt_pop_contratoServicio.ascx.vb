' Popup control that adds or edits one service line of a contract. s_establecerParametro takes
' either a contract id alone or "contract|service", and in the second case it loads the existing
' line's price list and service type into the selectors. The save click inserts when the stored
' service id is 0 and updates otherwise, then raises the accept event with "guardar".
Imports System.Data.Common
Imports System.Web.UI.WebControls
Imports samm_web
Partial Class controles_cnt_pop_contratoServicio
    Inherits Componente

    ''' <summary>
    ''' Held in ViewState so it survives the postback of the save click; 0 marks a new line.
    ''' </summary>
    Public Property a_int_idContrato_Servicio() As Integer
        Get
            Return Me.ViewState("a_int_idContrato_Servicio")
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("a_int_idContrato_Servicio") = value
        End Set
    End Property

    Public Overrides Sub s_establecerParametro(ByVal p_str As String)
        MyBase.s_establecerParametro(p_str)
        s_inicializarControles()
        ' Example: "15|7" sets contract 15 and loads service 7, while "15" sets contract 15 and
        ' service 0.
        If p_str.Contains("|") Then
            Me.a_int_idRegistro = p_str.Split("|")(0)
            Me.a_int_idContrato_Servicio = p_str.Split("|")(1)
            s_enlazarRespuesta()
        Else
            Me.a_int_idRegistro = p_str
            Me.a_int_idContrato_Servicio = 0
        End If
    End Sub

    Private Sub s_inicializarControles()
        Me.lbl_mensaje.Text = ""
        ' Selectors are bound before s_enlazarRespuesta sets their selected values.
        Me.bus_lista.s_enlazar()
        Me.bus_servicio.s_enlazar()
    End Sub

    Private Sub s_enlazarRespuesta()
        Dim obj_servicio As New capadatos.samm_datos.cnt_contrato_tipoServicio(Me.a_int_idContrato_Servicio, web.f_int_usuarioActual)
        Me.bus_lista.ValorSeleccionado = obj_servicio.a_int_id_listaPrecio
        Me.bus_servicio.ValorSeleccionado = obj_servicio.a_int_id_tipoServicio
    End Sub

    Protected Sub bti_guardar_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles bti_guardar.Click
        ' Only the price list is required; the service type is not checked.
        If Me.bus_lista.ValorSeleccionado > 0 Then
            Dim obj_servicio As New capadatos.samm_datos.cnt_contrato_tipoServicio(web.f_int_usuarioActual)
            obj_servicio.a_int_id = Me.a_int_idContrato_Servicio
            obj_servicio.a_int_id_listaPrecio = Me.bus_lista.ValorSeleccionado
            obj_servicio.a_int_id_tipoServicio = Me.bus_servicio.ValorSeleccionado
            obj_servicio.a_int_id_contrato = Me.a_int_idRegistro
            If Me.a_int_idContrato_Servicio = 0 Then
                obj_servicio.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("cnt_contrato"), Nothing)
            Else
                obj_servicio.f_strActualizar(Nothing)
            End If
            MyBase.OnAceptar(Me, New CommandEventArgs("guardar", True))
        Else
            Me.lbl_mensaje.Text = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "noListaPrecio")
        End If
    End Sub

End Class
