' Sustituto (stand-in) de la API web de la aplicación, que no es parte de este programa. Atiende en
' la dirección del appSetting urlApiSAMM del web.config del sitio (127.0.0.1) solo
' POST /api/cnt/proyectarVisitasPeriodicas: revisa la forma de la credencial Basic que envía la
' página, proyecta las filas recibidas con samcore.ProyeccionContrato sobre la base del sitio y responde
' {"respuesta":200,"log":[{"posicion":…,"mensaje":…}]}, u otro código con su "mensaje".
' Uso: mono ApiSamm.exe <web.config del sitio>
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq
Imports Newtonsoft.Json.Linq

Module ApiSamm

    Private m_obj_config As XDocument

    ''' <summary>
    ''' Atiende las solicitudes una a una hasta que se detiene el proceso.
    ''' </summary>
    Sub Main(ByVal p_str_argumentos As String())
        m_obj_config = XDocument.Load(If(p_str_argumentos.Length > 0, p_str_argumentos(0), "web.config"))
        capadatos.samm_datos.tablas.a_str_conexion = (From c In m_obj_config...<connectionStrings>.<add> Where c.@name = "samm" Select c.@connectionString).First()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-CO")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("es-CO")
        Dim l_obj_escucha As New HttpListener()
        l_obj_escucha.Prefixes.Add(f_str_ajuste("urlApiSAMM").TrimEnd("/"c) & "/")
        l_obj_escucha.Start()
        Do
            Dim l_obj_contexto As HttpListenerContext = l_obj_escucha.GetContext()
            Dim l_int_codigo As Integer
            Dim l_obj_respuesta As JObject
            Try
                l_obj_respuesta = f_obj_atender(l_obj_contexto.Request, l_int_codigo)
            Catch ex As Exception
                l_int_codigo = 500
                l_obj_respuesta = New JObject(New JProperty("mensaje", ex.Message))
            End Try
            l_obj_respuesta.AddFirst(New JProperty("respuesta", l_int_codigo))
            Dim l_byt_cuerpo As Byte() = Encoding.UTF8.GetBytes(l_obj_respuesta.ToString(Newtonsoft.Json.Formatting.None))
            l_obj_contexto.Response.StatusCode = l_int_codigo
            l_obj_contexto.Response.ContentType = "application/json; charset=utf-8"
            l_obj_contexto.Response.OutputStream.Write(l_byt_cuerpo, 0, l_byt_cuerpo.Length)
            l_obj_contexto.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' Respuesta a una solicitud (sin "respuesta") y su código.
    ''' </summary>
    Private Function f_obj_atender(ByVal p_obj_solicitud As HttpListenerRequest, ByRef p_int_codigo As Integer) As JObject
        If p_obj_solicitud.HttpMethod <> "POST" OrElse p_obj_solicitud.Url.AbsolutePath <> "/api/cnt/proyectarVisitasPeriodicas" Then
            p_int_codigo = 404
            Return New JObject(New JProperty("mensaje", "No existe el método " & p_obj_solicitud.HttpMethod & " " & p_obj_solicitud.Url.AbsolutePath))
        End If
        If Not f_bol_credencialValida(p_obj_solicitud.Headers("Authorization")) Then
            p_int_codigo = 401
            Return New JObject(New JProperty("mensaje", "Credencial no válida"))
        End If
        Dim l_arr_filas As JArray
        Try
            Using l_obj_lector As New StreamReader(p_obj_solicitud.InputStream, Encoding.UTF8)
                l_arr_filas = JArray.Parse(l_obj_lector.ReadToEnd())
            End Using
        Catch ex As Exception
            p_int_codigo = 400
            Return New JObject(New JProperty("mensaje", "El cuerpo no es una lista JSON de filas: " & ex.Message))
        End Try

        '-- las filas como tabla, con las columnas que traigan
        Dim l_dtt_datos As New DataTable()
        For Each l_obj_fila As JObject In l_arr_filas
            Dim l_dtr_fila As DataRow = l_dtt_datos.NewRow()
            For Each l_obj_campo As JProperty In l_obj_fila.Properties()
                If Not l_dtt_datos.Columns.Contains(l_obj_campo.Name) Then l_dtt_datos.Columns.Add(l_obj_campo.Name, GetType(Object))
                Dim l_obj_valor As Object = If(TypeOf l_obj_campo.Value Is JValue, CType(l_obj_campo.Value, JValue).Value, Nothing)
                l_dtr_fila(l_obj_campo.Name) = If(l_obj_valor, DBNull.Value)
            Next
            l_dtt_datos.Rows.Add(l_dtr_fila)
        Next

        Dim l_lst_log As List(Of KeyValuePair(Of Integer, String)) = New samcore.ProyeccionContrato().f_lst_proyectar(l_dtt_datos, CInt(f_str_ajuste("idUsuario")), f_str_ajuste("licencia") & "", f_str_ajuste("eid"))
        p_int_codigo = 200
        Return New JObject(New JProperty("log", New JArray(l_lst_log.Select(Function(r) New JObject(New JProperty("posicion", r.Key), New JProperty("mensaje", r.Value))))))
    End Function

    ''' <summary>
    ''' Forma de la credencial que envía la página: "Basic " y en base64 "token@cargarVisitasExcel:&lt;sesión&gt;".
    ''' </summary>
    Private Function f_bol_credencialValida(ByVal p_str_autorizacion As String) As Boolean
        If p_str_autorizacion Is Nothing OrElse Not p_str_autorizacion.StartsWith("Basic ") Then Return False
        Try
            Dim l_str_partes As String() = Encoding.UTF8.GetString(Convert.FromBase64String(p_str_autorizacion.Substring(6).Trim())).Split(":"c)
            Return l_str_partes.Length = 2 AndAlso l_str_partes(0) = "token@cargarVisitasExcel" AndAlso l_str_partes(1) <> ""
        Catch ex As FormatException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Valor de un appSetting del web.config del sitio.
    ''' </summary>
    Private Function f_str_ajuste(ByVal p_str_clave As String) As String
        Return (From a In m_obj_config...<appSettings>.<add> Where a.@key = p_str_clave Select a.@value).FirstOrDefault()
    End Function

End Module
