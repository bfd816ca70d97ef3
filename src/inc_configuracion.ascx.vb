' Shows and saves the configuration of one contract record whose id is kept in ViewState.
' s_enlazar loads the record, fills six lookup selectors with filters, values and texts, and then
' rebuilds two child controls for the same id. Page_Load recreates those child controls and
' applies the required-field flags on every request, and the accept button saves the selector
' values through s_guardar. s_guardar inserts when the id is 0 and updates otherwise, then keeps
' the returned id so that later saves update the same record.
Imports System.Collections.Generic
Imports samm_web.web
Imports samm_controles

Partial Class controles_cnt_inc_configuracion
    Inherits Componente

    Private t_obj_tiemposRespuesta As System.Web.UI.Control
    Private t_obj_tiposServicio As System.Web.UI.Control

    ''' <summary>
    ''' The id of the contract being edited, kept in ViewState so it lasts across postbacks. If
    ''' nothing was stored, Nothing converts to 0, which s_guardar treats as a new draft.
    ''' </summary>
    Public Property a_int_idRegistroSeleccionado() As Integer
        Get
            Return Me.ViewState("a_int_idRegistroSeleccionado")
        End Get
        Set(ByVal value As Integer)
            Me.ViewState("a_int_idRegistroSeleccionado") = value
        End Set
    End Property


    ''' <summary>
    ''' Stores the id first, because both s_guardar and s_inicializarControles read it from the
    ''' property and not from the parameter. When the id is 0 or negative, no record is loaded and
    ''' only the child controls are rebuilt.
    ''' </summary>
    Public Overrides Sub s_enlazar(p_int_idContrato As Integer)
        Me.a_int_idRegistroSeleccionado = p_int_idContrato
        If p_int_idContrato > 0 Then
            ' Loads the contract for the current user. Every selector value and display text below
            ' comes from this object.
            Dim l_cnt_contrato As New capadatos.samm_datos.cnt_contrato(p_int_idContrato, samm_web.web.f_int_usuarioActual)

            Me.lbl_id_subtipoDocumento.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contrato_id_subtipodocumento")
            Me.lbl_id_estadoTipoDocumento.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contrato_id_estadotipodocumento")
            Me.lbl_id_tipoServicio.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contrato_id_tiposervicio")
            Me.lbl_id_departamentoSolicitud.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contrato_id_departamentosolicitud")
            Me.lbl_id_usuario_coordinador.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contrato_id_usuario_coordinador")
            Me.lbl_subtipoDocumentoSolicitud.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_cnt", "enlazar_ot_a_sol")

            ' Limits the subtype and initial-state selectors to rows of the OT document type.
            Me.bus_subtipoDocumento.a_str_filtros = "id_tipoDocumento=" & capadatos.samm_datos.doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT
            Me.bus_estadoTipoDocumento.a_str_filtros = "id_tipoDocumento=" & capadatos.samm_datos.doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT
            ' Builds the filter "active = 1 and id_tipoDocumento = 1".
            Me.bus_subtipoDocumentoSolicitud.a_str_filtros = "active = 1 and id_tipoDocumento = " & 1
            Me.bus_usuario_coordinador.a_str_campo = "nombre"
            ' Only users whose position is active and flagged as coordinator can be chosen, and
            ' they are listed by the "nombre" field.
            Me.bus_usuario_coordinador.a_str_filtros = "id_cargo in (select id from seg_cargo where active=1 and esCoordinador=1)"

            ' Each selector gets both the stored id and its display text, so it can show the
            ' current choice without a lookup.
            Me.bus_subtipoDocumento.ValorSeleccionado = l_cnt_contrato.a_int_id_subtipoDocumento
            Me.bus_subtipoDocumento.a_str_texto = l_cnt_contrato.a_str_subtipoDocumento_aux
            Me.bus_estadoTipoDocumento.ValorSeleccionado = l_cnt_contrato.a_int_id_estadoTipoDocumento_inicial
            Me.bus_estadoTipoDocumento.a_str_texto = l_cnt_contrato.a_str_estadoTipoDocumento_inicial_aux
            Me.bus_tipoServicio.ValorSeleccionado = l_cnt_contrato.a_int_id_tipoServicio
            Me.bus_tipoServicio.a_str_texto = l_cnt_contrato.a_str_tipoServicio_aux
            Me.bus_departamentoSolicitud.ValorSeleccionado = l_cnt_contrato.a_int_id_departamentoSolicitud
            Me.bus_departamentoSolicitud.a_str_texto = l_cnt_contrato.a_str_departamentoSolicitud_aux
            Me.bus_usuario_coordinador.ValorSeleccionado = l_cnt_contrato.a_int_id_usuario_coordinador
            Me.bus_usuario_coordinador.a_str_texto = l_cnt_contrato.a_str_usuario_coordinador_aux
            Me.bus_subtipoDocumentoSolicitud.ValorSeleccionado = l_cnt_contrato.a_int_id_subtipoDocumento_solicitud
            Me.bus_subtipoDocumentoSolicitud.a_str_texto = l_cnt_contrato.a_str_subtipoDocumento_solicitud_aux

            ' s_enlazar is called only after the filters, values and texts are set, so each
            ' selector binds with them.
            Call Me.bus_tipoServicio.s_enlazar()
            Call Me.bus_subtipoDocumento.s_enlazar()
            Call Me.bus_estadoTipoDocumento.s_enlazar()
            Call Me.bus_departamentoSolicitud.s_enlazar()
            Call Me.bus_usuario_coordinador.s_enlazar()
            Call Me.bus_subtipoDocumentoSolicitud.s_enlazar()

            ' When the contract has no subtype (value 0 or less), the user's saved preference is
            ' used instead. An empty preference leaves the selector unchanged.
            If Me.bus_subtipoDocumento.ValorSeleccionado <= 0 Then
                Dim l_str_preferencia As String = f_str_leerPreferencia(samm_logica.enu_preferencias.cnt_subtipoDocumento.ToString())
                If l_str_preferencia <> "" Then
                    Me.bus_subtipoDocumento.ValorSeleccionado = CInt(l_str_preferencia)
                End If
            End If
        End If
        ' Page_Load already bound the subcontrols with the previous id, so they are rebuilt
        ' here with the id just selected, 0 included.
        Call s_inicializarControles()
    End Sub

    Protected Sub bti_aceptar_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles bti_aceptar.Click
        Call s_guardar()
    End Sub

    ''' <summary>
    ''' Reloads the contract by the stored id and copies onto it only the selectors that hold a
    ''' choice. A value of -1 means no choice, so that field keeps the value loaded from the record.
    ''' </summary>
    Private Sub s_guardar()
        Dim l_cnt_contrato As New capadatos.samm_datos.cnt_contrato(Me.a_int_idRegistroSeleccionado, samm_web.web.f_int_usuarioActual)
        Dim l_str_error As String = ""

        If bus_subtipoDocumento.ValorSeleccionado <> -1 Then
            l_cnt_contrato.a_int_id_subtipoDocumento = Me.bus_subtipoDocumento.ValorSeleccionado
        End If
        If bus_estadoTipoDocumento.ValorSeleccionado <> -1 Then
            l_cnt_contrato.a_int_id_estadoTipoDocumento_inicial = Me.bus_estadoTipoDocumento.ValorSeleccionado
        End If
        If bus_tipoServicio.ValorSeleccionado <> -1 Then
            l_cnt_contrato.a_int_id_tipoServicio = Me.bus_tipoServicio.ValorSeleccionado
        End If
        If bus_departamentoSolicitud.ValorSeleccionado <> -1 Then
            l_cnt_contrato.a_int_id_departamentoSolicitud = Me.bus_departamentoSolicitud.ValorSeleccionado
        End If
        If bus_usuario_coordinador.ValorSeleccionado <> -1 Then
            l_cnt_contrato.a_int_id_usuario_coordinador = Me.bus_usuario_coordinador.ValorSeleccionado
        End If
        If bus_subtipoDocumentoSolicitud.ValorSeleccionado <> -1 Then
            l_cnt_contrato.a_int_id_subtipoDocumento_solicitud = Me.bus_subtipoDocumentoSolicitud.ValorSeleccionado
        End If

        If Me.a_int_idRegistroSeleccionado = 0 Then 'nuevo borrador
            ' An insert needs the license and the current company. An update needs only the loaded
            ' record.
            l_str_error = l_cnt_contrato.f_strInsertar(samm_web.web.f_str_licencia(True), samm_web.web.f_str_empresaActual, Nothing)
        Else
            l_str_error = l_cnt_contrato.f_strActualizar(Nothing)
        End If

        ' Any non-empty text from the data layer is treated as failure and raised as an exception,
        ' prefixed with the generic save-error message.
        If l_str_error <> "" Then
            Throw New Exception(Resources.res_mensajes.errorGuardar & l_str_error)
        End If

        ' After an insert the contract carries its new id, for example 0 becomes 57, and storing
        ' it makes the next click update record 57 instead of inserting again.
        If Me.a_int_idRegistroSeleccionado <> l_cnt_contrato.a_int_id Then
            Me.a_int_idRegistroSeleccionado = l_cnt_contrato.a_int_id
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, because controls added at run time must be
    ''' recreated each time for their state and events to work.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Call s_inicializarControles()
        Call camposRequeridosObligatorios()
    End Sub

    ''' <summary>
    ''' Removes any child controls added earlier in this request before loading new ones. Without
    ''' this, the call from s_enlazar after Page_Load would leave two copies in each panel.
    ''' </summary>
    Private Sub s_inicializarControles()

        Me.pnl_tiemposRespuesta.Controls.Remove(t_obj_tiemposRespuesta)
        Me.pnl_tiposServicio.Controls.Remove(t_obj_tiposServicio)

        t_obj_tiemposRespuesta = Me.LoadControl("../../controles/cnt/inc_tiemposRespuesta.ascx")
        t_obj_tiposServicio = Me.LoadControl("../../controles/cnt/inc_tiposServicio.ascx")

        Me.pnl_tiemposRespuesta.Controls.Add(t_obj_tiemposRespuesta)
        Me.pnl_tiposServicio.Controls.Add(t_obj_tiposServicio)
        Me.pnl_tiemposRespuesta.GroupingText = f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_tiemporespuesta_tiemporespuesta")
        Me.pnl_tiposServicio.GroupingText = f_str_textoDesdeArchivoRecurso("res_metadata", "cnt_contrato_tiposervicio_id_tiposervicio")

        ' LoadControl returns a plain Control, so each child's s_enlazar is found by name and
        ' invoked with the current id as its only argument.
        Dim oMI_tiemposRespuesta As System.Reflection.MethodInfo = t_obj_tiemposRespuesta.GetType().GetMethod("s_enlazar")
        Dim oMI_tiposServicio As System.Reflection.MethodInfo = t_obj_tiposServicio.GetType().GetMethod("s_enlazar")

        Try
            oMI_tiemposRespuesta.Invoke(t_obj_tiemposRespuesta, New Object() {Me.a_int_idRegistroSeleccionado})
            oMI_tiposServicio.Invoke(t_obj_tiposServicio, New Object() {Me.a_int_idRegistroSeleccionado})
        Catch t_ex As Exception
            ' Invoke wraps errors thrown inside the called method, so the inner exception is the
            ' one reported and kept.
            Throw New Exception("Error no controlado: " & t_ex.InnerException.Message, t_ex.InnerException)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the required-field settings for the OT document type. For each of five columns, the
    ''' first matching row decides whether the label uses the "lblobligatorio" style and whether the
    ''' selector is marked obligatory.
    ''' </summary>
    Public Sub camposRequeridosObligatorios()
        Dim dttDatos As DataTable = camposRequeridos.f_dtt_document(capadatos.samm_datos.doc_subtipoDocumento.SubtipoDocumento.TipoDocumentoOT)
        Dim dvDatos As DataView
        dvDatos = New DataView(dttDatos, "columna = 'id_subtipoDocumento'", "", DataViewRowState.CurrentRows)
        If dvDatos.ToTable.Rows(0).Item("requerido") = True Then
            lbl_id_subtipoDocumento.CssClass = "lblobligatorio"
            bus_subtipoDocumento.a_bln_obligatorio = True
        Else
            lbl_id_subtipoDocumento.CssClass = "lbl"
            bus_subtipoDocumento.a_bln_obligatorio = False
        End If
        dvDatos = New DataView(dttDatos, "columna = 'id_estadoTipoDocumento'", "", DataViewRowState.CurrentRows)
        If dvDatos.ToTable.Rows(0).Item("requerido") = True Then
            lbl_id_estadoTipoDocumento.CssClass = "lblobligatorio"
            bus_estadoTipoDocumento.a_bln_obligatorio = True
        Else
            lbl_id_estadoTipoDocumento.CssClass = "lbl"
            bus_estadoTipoDocumento.a_bln_obligatorio = False
        End If
        dvDatos = New DataView(dttDatos, "columna = 'id_tipoServicio'", "", DataViewRowState.CurrentRows)
        If dvDatos.ToTable.Rows(0).Item("requerido") = True Then
            lbl_id_tipoServicio.CssClass = "lblobligatorio"
            bus_tipoServicio.a_bln_obligatorio = True
        Else
            lbl_id_tipoServicio.CssClass = "lbl"
            bus_tipoServicio.a_bln_obligatorio = False
        End If
        dvDatos = New DataView(dttDatos, "columna = 'id_usuario_coordinador'", "", DataViewRowState.CurrentRows)
        If dvDatos.ToTable.Rows(0).Item("requerido") = True Then
            lbl_id_usuario_coordinador.CssClass = "lblobligatorio"
            bus_usuario_coordinador.a_bln_obligatorio = True
        Else
            lbl_id_usuario_coordinador.CssClass = "lbl"
            bus_usuario_coordinador.a_bln_obligatorio = False
        End If
        dvDatos = New DataView(dttDatos, "columna = 'id_departamentoSolicitud'", "", DataViewRowState.CurrentRows)
        If dvDatos.ToTable.Rows(0).Item("requerido") = True Then
            lbl_id_departamentoSolicitud.CssClass = "lblobligatorio"
            bus_departamentoSolicitud.a_bln_obligatorio = True
        Else
            lbl_id_departamentoSolicitud.CssClass = "lbl"
            bus_departamentoSolicitud.a_bln_obligatorio = False
        End If
    End Sub


End Class
