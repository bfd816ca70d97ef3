' Handles a maintenance-visit spreadsheet upload in a web control, imports a chosen sheet into the
' shared table m_dtt_archivo, and reports every outcome in txtLog. The upload button saves the
' file under a per-user name, then s_cargarInformacion reads the sheet, renames its headers and
' posts the rows as JSON to the SAMM API, whose per-row messages are shown and also written to a
' text log file. An overload with a string parameter takes another route: it validates the
' headers, drops empty rows and projects the visits through a contract object. Throughout, an
' empty txtLog means no error so far, so each step checks it before continuing.
Imports Newtonsoft.Json.Linq
Imports samm_web.web

Partial Public Class controles_cnt_pop_cargarVisitas
    Inherits samm_controles.cargueArchivos

    Protected WithEvents ful_archivo As Global.System.Web.UI.WebControls.FileUpload

    Protected WithEvents lbl_hoja As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txt_hoja As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents rfv_hoja_1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    Protected WithEvents rfv_hoja_2 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    ''' <summary>
    ''' The button whose click uploads the file and then starts the import.
    ''' </summary>
    Protected WithEvents bti_actualizar As Global.controles.BotonImagen

    ''' <summary>
    ''' Collects every message from upload, loading, renaming and the API; an empty Text is read as
    ''' success at each step.
    ''' </summary>
    Protected WithEvents txtLog As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents hprLog As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''Se requiere para admitir el objeto Profile fuertemente tipado.
    '''</summary>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Se requiere para admitir el objeto ApplicationInstance fuertemente tipado.
    '''</summary>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property

    ''' <summary>
    ''' Kept in ViewState so the value survives postbacks; it reads as Nothing until first set.
    ''' </summary>
    Private Property a_str_archivoSeleccionado() As String
        Get
            Return ViewState("a_str_archivoSeleccionado")
        End Get
        Set(ByVal value As String)
            ViewState("a_str_archivoSeleccionado") = value
        End Set
    End Property

    ''' <summary>
    ''' Set once when the control instance is created, which happens on each request.
    ''' </summary>
    Private t_dat_fechaActual As Date = Now

    ''' <summary>
    ''' Runs on every load, including the postback from the button, so the upload path and target
    ''' table are ready before the click handler reads them; adding the user id to the file name
    ''' keeps each user's upload apart.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '-- variables de carga
        m_str_nombreArchivo = Me.Server.MapPath("../../plantillas/temp/") & "importarVisitas_" & f_int_usuarioActual() & ".xls"
        m_str_tabla = "cnt_contrato_catalogo.tempario"
    End Sub

    Protected Sub bti_actualizar_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles bti_actualizar.Click

        '-- cargar el archivo al servidor
        txtLog.Text = f_str_subirArchivo(m_str_nombreArchivo, ful_archivo.PostedFile, "*")

        '-- si se pudo subir el archivo entonces deshabilitar
        '-- la opcion de cambiar archivo
        If txtLog.Text = "" Then
            ' An empty upload result means the file was saved, so the sheet name is locked for the
            ' rest of the import.
            txt_hoja.ReadOnly = True
        End If

        '-- cargar informacion
        s_cargarInformacion()
    End Sub

    Public Sub s_cargarInformacion()

        ' The sheet message is appended rather than assigned so a message from the upload step
        ' stays visible.
        txtLog.Text &= f_str_cargarHoja("*", txt_hoja.Text)

        If m_dtt_archivo IsNot Nothing Then

            ' Renaming happens before the empty-log check, so a missing header found here stops
            ' the data from being sent.
            s_normalizarNombreColumnas()

            If String.IsNullOrEmpty(txtLog.Text) Then
                ' Json.NET writes a DataTable as an array of row objects keyed by column name, so
                ' the renamed headers become the API's property names.
                Dim l_str_json As String = Newtonsoft.Json.JsonConvert.SerializeObject(m_dtt_archivo)
                Dim mensaje As String = f_str_cargarVisitasSammApi(l_str_json)

                txtLog.Text &= IIf(txtLog.Text = "", mensaje, vbCrLf & mensaje)
                ' The log path drops the first four characters of the table name:
                ' "cnt_contrato_catalogo.tempario" gives
                ' ".../plantillas/temp/logcontrato_catalogo.tempario_<user>.txt".
                txtLog.Text &= f_str_guardarArchivoPlano(
                    Me.Server.MapPath("../../plantillas/temp") & "/log" &
                    Right(m_str_tabla, m_str_tabla.Length - 4) & "_" &
                    f_int_usuarioActual() & ".txt", mensaje)

                ' Still empty only when the API gave an empty message and saving the log gave
                ' none, for example a 200 answer with an empty log array.
                If txtLog.Text = "" Then
                    txtLog.Text = Resources.res_mensajes.actualizacionSatisfactoria
                End If

            End If

        Else
            txtLog.Text &= Resources.res_mensajes.errorGuardar
        End If


    End Sub

    Public Sub s_normalizarNombreColumnas()

        ' Columns("name") gives Nothing for a header that is absent, so the rename throws; the
        ' catch appends the message to txtLog, which blocks the send, while renames done before
        ' the failure remain in place.
        Try
            '- Paso 1. se normalizar los nombre de las columnas
            m_dtt_archivo.Columns("Plan").ColumnName = "NumeroContrato"
            m_dtt_archivo.Columns("Oficina").ColumnName = "SerialEquipo"
            m_dtt_archivo.Columns("Rutina").ColumnName = "CodigoInventarioCatalogo"
            m_dtt_archivo.Columns("Fecha inicial").ColumnName = "FechaInicial"
            m_dtt_archivo.Columns("Tipo Periodo").ColumnName = "TipoPeriodo"
            m_dtt_archivo.Columns("Periodo").ColumnName = "Periodo"
            m_dtt_archivo.Columns("Dia").ColumnName = "Dia"
            m_dtt_archivo.Columns("Estrategia").ColumnName = "Estrategia"
            m_dtt_archivo.Columns("Día Habil").ColumnName = "DiaHabil"
            m_dtt_archivo.Columns("Proveedor").ColumnName = "NitTercero"

            ' Sets every row's state back to Unchanged after the renames.
            m_dtt_archivo.AcceptChanges()

        Catch ex As Exception
            txtLog.Text &= ex.Message
        End Try
    End Sub

    Private Function f_str_cargarVisitasSammApi(p_str_body As String) As String
        ' Basic credentials are built from a fixed user part and the current session id, encoded
        ' with the system default encoding, for example "token@cargarVisitasExcel:<sessionId>" in
        ' Base64.
        Dim l_str_basic As String = "Basic " & Convert.ToBase64String(System.Text.Encoding.Default.GetBytes("token@cargarVisitasExcel:" & System.Web.HttpContext.Current.Session.SessionID))

        Dim l_obj_servicio As New samm_logica.samm_notificacion.WebServices
        Dim r_str_respuesta As String = l_obj_servicio.f_str_consumirSAMMAPI("POST", "/api/cnt/proyectarVisitasPeriodicas", p_str_body, True, l_str_basic)

        ' If the call is not reported as successful, or the answer code is not 200, the raw
        ' response text is returned unchanged as the message.
        If l_obj_servicio.m_bol_exitoso Then
            Dim objJson As JObject = JObject.Parse(r_str_respuesta)

            If objJson("respuesta").ToString = 200 Then
                Dim l_lst_mensajes As New List(Of String)()
                Dim objLog As JObject

                ' Each log entry becomes "Fila: <posicion>", a line break, then its "mensaje", and
                ' the entries are joined with line breaks.
                For Each objLog In JArray.Parse(objJson("log").ToString)
                    l_lst_mensajes.Add("Fila: " & objLog("posicion").ToString & Environment.NewLine & objLog("mensaje").ToString)
                Next

                r_str_respuesta = String.Join(Environment.NewLine, l_lst_mensajes.ToArray)
            End If
        End If

        Return r_str_respuesta

    End Function

    Public Sub s_cargarInformacion(ByVal p_str_eid As String)


        Dim l_str_log As String = ""
        Dim l_str_resultado As String = ""

        Dim l_int_cantidadInsertada As Integer = 0
        Dim l_int_cantidadActualizada As Integer = 0
        Dim l_int_cantidadNoEncontrada As Integer = 0

        Dim l_str_textoRegistros As String = ""
        Dim l_str_mensajeInconsistencia As String = ""


        Dim l_gen_bodegas As New capadatos.samm_datos.gen_bodega(f_int_usuarioActual)

        ' Works on the same shared table and log as the overload without parameters, but processes
        ' the rows in this process instead of calling the API.
        txtLog.Text &= f_str_cargarHoja("*", txt_hoja.Text)

        If m_dtt_archivo IsNot Nothing Then

            ' Assigns instead of appending, so the validation result alone decides whether the
            ' import continues.
            txtLog.Text = f_str_validarColumnas()

            If txtLog.Text = "" Then

                '-- remover filas vacias si aplica
                s_removerFilasVacias()

                Dim l_cnt_contrato As samcore.IContrato
                l_cnt_contrato = samcore.FabricaContrato.getContrato("01", "", f_int_usuarioActual)

                ' The returned text holds the inconsistencies found while projecting, and it is
                ' both shown and written to the log file.
                l_str_mensajeInconsistencia = l_cnt_contrato.f_str_proyectarVisitasPeriodicas(m_dtt_archivo, f_int_usuarioActual, f_str_licencia(True), f_str_empresaActual())

                l_str_resultado = l_int_cantidadInsertada & " registro(s) insertados" & vbCrLf
                l_str_resultado &= l_int_cantidadActualizada & " registro(s) actualizados" & vbCrLf
                l_str_resultado &= l_int_cantidadNoEncontrada & " registro(s) no encontrados" & vbCrLf & "CODIGOS NO ENCONTRADOS" & vbCrLf & l_str_textoRegistros

                l_str_log = l_str_resultado & l_str_log

                l_str_log = l_str_mensajeInconsistencia

                ' A line break goes before the message only when something is already logged.
                txtLog.Text &= IIf(txtLog.Text = "", l_str_mensajeInconsistencia, vbCrLf & l_str_mensajeInconsistencia)
                txtLog.Text &= f_str_guardarArchivoPlano(
                    Me.Server.MapPath("../../plantillas/temp") & "/log" &
                    Right(m_str_tabla, m_str_tabla.Length - 4) & "_" &
                    f_int_usuarioActual() & ".txt", l_str_log)

                ' Shows the success message only when projecting and saving the log both produced
                ' no text.
                If txtLog.Text = "" Then
                    txtLog.Text = Resources.res_mensajes.actualizacionSatisfactoria
                End If

            End If
        Else
            txtLog.Text &= Resources.res_mensajes.errorGuardar
        End If

    End Sub

    ''' <summary>
    ''' Returns one line, each preceded by a line break, for every required header not found among
    ''' the ten checked; an empty string means all are present, and the names match the ones
    ''' s_normalizarNombreColumnas renames.
    ''' </summary>
    Private Function f_str_validarColumnas() As String
        Dim l_str_mensaje As String = ""


        If Not m_dtt_archivo.Columns.Contains("Plan") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Plan"
        End If

        If Not m_dtt_archivo.Columns.Contains("Oficina") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Oficina"
        End If

        If Not m_dtt_archivo.Columns.Contains("Rutina") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Rutina"
        End If

        If Not m_dtt_archivo.Columns.Contains("Fecha inicial") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Fecha inicial"
        End If

        If Not m_dtt_archivo.Columns.Contains("Tipo Periodo") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Tipo Periodo"
        End If

        If Not m_dtt_archivo.Columns.Contains("Periodo") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Periodo"
        End If

        If Not m_dtt_archivo.Columns.Contains("Dia") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Dia"
        End If

        If Not m_dtt_archivo.Columns.Contains("Estrategia") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Estrategia"
        End If

        If Not m_dtt_archivo.Columns.Contains("Día Habil") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Día Habil"
        End If

        If Not m_dtt_archivo.Columns.Contains("Proveedor") Then
            l_str_mensaje &= vbCrLf & "No existe la columna Proveedor"
        End If

        Return l_str_mensaje
    End Function

End Class
