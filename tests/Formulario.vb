Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Una página del sitio como la ve un navegador sin script: guarda los campos de su formulario
''' (__VIEWSTATE incluido) y la cookie de la sesión entre postbacks. Los campos se nombran por el
''' final de su nombre ("inc_pagos$bti_nuevo"), pues los contenedores anteponen sus ID.
''' </summary>
Public Class Formulario

    Private ReadOnly m_obj_cliente As HttpClient = New HttpClient(New HttpClientHandler() With {.CookieContainer = New CookieContainer()})
    Private m_obj_url As Uri
    Private m_dic_campos As New Dictionary(Of String, String)
    Private m_dic_botones As New Dictionary(Of String, String)
    Private m_lst_destinos As New List(Of String)
    Private m_lst_casillas As New List(Of String)
    Private ReadOnly m_dic_archivos As New Dictionary(Of String, KeyValuePair(Of String, Byte()))

    ''' <summary>HTML de la última respuesta.</summary>
    Public Property a_str_html As String

    ''' <summary>
    ''' Abre la página dada (ruta bajo la raíz del sitio), pedida por el navegador dado si lo hay.
    ''' </summary>
    Public Sub New(ByVal p_str_ruta As String, Optional ByVal p_str_navegador As String = Nothing)
        If p_str_navegador IsNot Nothing Then m_obj_cliente.DefaultRequestHeaders.Add("User-Agent", p_str_navegador)
        s_leer(m_obj_cliente.GetAsync(c_str_base & p_str_ruta).Result)
    End Sub

    ''' <summary>
    ''' Valor actual del campo cuyo nombre termina en el dado.
    ''' </summary>
    Public Function f_str_campo(ByVal p_str_fin As String) As String
        Return m_dic_campos(f_str_nombre(m_dic_campos.Keys, p_str_fin))
    End Function

    ''' <summary>
    ''' Fija el valor del campo cuyo nombre termina en el dado.
    ''' </summary>
    Public Sub s_fijar(ByVal p_str_fin As String, ByVal p_str_valor As String)
        m_dic_campos(f_str_nombre(m_dic_campos.Keys, p_str_fin)) = p_str_valor
    End Sub

    ''' <summary>
    ''' Marca la casilla u opción cuyo nombre termina en el dado con su valor (Nothing la desmarca).
    ''' </summary>
    Public Sub s_marcar(ByVal p_str_fin As String, ByVal p_str_valor As String)
        Dim l_str_nombre As String = f_str_nombre(m_lst_casillas, p_str_fin)
        If p_str_valor Is Nothing Then m_dic_campos.Remove(l_str_nombre) Else m_dic_campos(l_str_nombre) = p_str_valor
    End Sub

    ''' <summary>
    ''' Adjunta un archivo al campo de archivo cuyo nombre termina en el dado (el próximo envío va
    ''' como multipart/form-data).
    ''' </summary>
    Public Sub s_adjuntar(ByVal p_str_fin As String, ByVal p_str_archivo As String, ByVal p_byt_contenido As Byte())
        m_dic_archivos(f_str_nombre(m_dic_campos.Keys, p_str_fin)) = New KeyValuePair(Of String, Byte())(p_str_archivo, p_byt_contenido)
    End Sub

    ''' <summary>
    ''' Pulsa el botón (de imagen o de envío) cuyo nombre termina en el dado.
    ''' </summary>
    Public Sub s_pulsar(ByVal p_str_fin As String)
        Dim l_str_boton As String = f_str_nombre(m_dic_botones.Keys, p_str_fin)
        Dim l_dic_envio As New Dictionary(Of String, String)(m_dic_campos)
        If m_dic_botones(l_str_boton) Is Nothing Then
            l_dic_envio(l_str_boton & ".x") = "5"
            l_dic_envio(l_str_boton & ".y") = "5"
        Else
            l_dic_envio(l_str_boton) = m_dic_botones(l_str_boton)
        End If
        s_enviar(l_dic_envio)
    End Sub

    ''' <summary>
    ''' Postback de script (__doPostBack) del control cuyo nombre termina en el dado, con su
    ''' argumento: "Select$0" de una grilla, "" de una lista que envía al cambiar.
    ''' </summary>
    Public Sub s_postback(ByVal p_str_fin As String, ByVal p_str_argumento As String)
        Dim l_dic_envio As New Dictionary(Of String, String)(m_dic_campos)
        l_dic_envio("__EVENTTARGET") = f_str_nombre(m_lst_destinos.Concat(m_dic_campos.Keys), p_str_fin)
        l_dic_envio("__EVENTARGUMENT") = p_str_argumento
        s_enviar(l_dic_envio)
    End Sub

    ''' <summary>
    ''' El único nombre que es el dado o termina en $ y el dado.
    ''' </summary>
    Private Shared Function f_str_nombre(ByVal p_lst_nombres As IEnumerable(Of String), ByVal p_str_fin As String) As String
        Dim l_lst_hallados As List(Of String) = p_lst_nombres.Where(Function(n) n = p_str_fin OrElse n.EndsWith("$" & p_str_fin)).Distinct().ToList()
        If l_lst_hallados.Count <> 1 Then Throw New Exception(l_lst_hallados.Count & " campos terminan en " & p_str_fin)
        Return l_lst_hallados(0)
    End Function

    ''' <summary>
    ''' Envía el formulario a su acción con los campos dados.
    ''' </summary>
    Private Sub s_enviar(ByVal p_dic_envio As Dictionary(Of String, String))
        Dim l_str_cuerpo As String = String.Join("&", p_dic_envio.Select(Function(c) WebUtility.UrlEncode(c.Key) & "=" & WebUtility.UrlEncode(c.Value)))
        Dim l_str_accion As String = WebUtility.HtmlDecode(Regex.Match(a_str_html, "<form\b[^>]*\baction=""([^""]*)""").Groups(1).Value)
        Dim l_obj_contenido As HttpContent = New StringContent(l_str_cuerpo, Encoding.UTF8, "application/x-www-form-urlencoded")
        If m_dic_archivos.Count > 0 Then
            Dim l_obj_partes As New MultipartFormDataContent()
            For Each l_par_campo As KeyValuePair(Of String, String) In p_dic_envio.Where(Function(c) Not m_dic_archivos.ContainsKey(c.Key))
                l_obj_partes.Add(New StringContent(l_par_campo.Value, Encoding.UTF8), l_par_campo.Key)
            Next
            For Each l_par_archivo As KeyValuePair(Of String, KeyValuePair(Of String, Byte())) In m_dic_archivos
                l_obj_partes.Add(New ByteArrayContent(l_par_archivo.Value.Value), l_par_archivo.Key, l_par_archivo.Value.Key)
            Next
            m_dic_archivos.Clear()
            l_obj_contenido = l_obj_partes
        End If
        s_leer(m_obj_cliente.PostAsync(New Uri(m_obj_url, l_str_accion), l_obj_contenido).Result)
    End Sub

    ''' <summary>
    ''' Lee la respuesta (falla si no es 200) y sus campos: input (casillas solo marcadas), select y
    ''' textarea; los botones y los destinos de __doPostBack se guardan aparte.
    ''' </summary>
    Private Sub s_leer(ByVal p_obj_respuesta As HttpResponseMessage)
        a_str_html = p_obj_respuesta.Content.ReadAsStringAsync().Result
        If Not p_obj_respuesta.IsSuccessStatusCode Then Throw New Exception(CInt(p_obj_respuesta.StatusCode) & ": " & a_str_html)
        m_obj_url = p_obj_respuesta.RequestMessage.RequestUri
        m_dic_campos = New Dictionary(Of String, String)
        m_dic_botones = New Dictionary(Of String, String)
        m_lst_casillas = New List(Of String)
        For Each l_mat_input As Match In Regex.Matches(a_str_html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim l_str_nombre As String = f_str_atributo(l_mat_input.Value, "name")
            Dim l_str_tipo As String = (f_str_atributo(l_mat_input.Value, "type") & "").ToLower()
            If l_str_nombre = "" OrElse f_bol_tiene(l_mat_input.Value, "disabled") Then Continue For
            Select Case l_str_tipo
                Case "image"
                    m_dic_botones(l_str_nombre) = Nothing
                Case "submit", "button"
                    m_dic_botones(l_str_nombre) = f_str_atributo(l_mat_input.Value, "value") & ""
                Case "checkbox", "radio"
                    m_lst_casillas.Add(l_str_nombre)
                    If f_bol_tiene(l_mat_input.Value, "checked") Then m_dic_campos(l_str_nombre) = If(f_str_atributo(l_mat_input.Value, "value"), "on")
                Case Else
                    m_dic_campos(l_str_nombre) = f_str_atributo(l_mat_input.Value, "value") & ""
            End Select
        Next
        For Each l_mat_lista As Match In Regex.Matches(a_str_html, "(<select\b[^>]*>)(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If f_bol_tiene(l_mat_lista.Groups(1).Value, "disabled") Then Continue For
            Dim l_lst_opciones As List(Of String) = Regex.Matches(l_mat_lista.Groups(2).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(m) m.Value).ToList()
            Dim l_str_opcion As String = If(l_lst_opciones.FirstOrDefault(Function(o) f_bol_tiene(o, "selected")), l_lst_opciones.FirstOrDefault())
            If l_str_opcion IsNot Nothing Then m_dic_campos(f_str_atributo(l_mat_lista.Groups(1).Value, "name")) = f_str_atributo(l_str_opcion, "value") & ""
        Next
        For Each l_mat_texto As Match In Regex.Matches(a_str_html, "(<textarea\b[^>]*>)(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            m_dic_campos(f_str_atributo(l_mat_texto.Groups(1).Value, "name")) = WebUtility.HtmlDecode(l_mat_texto.Groups(2).Value)
        Next
        m_lst_destinos = Regex.Matches(WebUtility.HtmlDecode(a_str_html), "__doPostBack\('([^']+)'").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
    End Sub

    ''' <summary>
    ''' Valor (decodificado) del atributo de la etiqueta; Nothing si no está.
    ''' </summary>
    Private Shared Function f_str_atributo(ByVal p_str_etiqueta As String, ByVal p_str_atributo As String) As String
        Dim l_mat_atributo As Match = Regex.Match(p_str_etiqueta, "\s" & p_str_atributo & "=(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        If Not l_mat_atributo.Success Then Return Nothing
        Return WebUtility.HtmlDecode(l_mat_atributo.Groups(2).Value & l_mat_atributo.Groups(3).Value)
    End Function

    ''' <summary>
    ''' La etiqueta tiene el atributo dado (disabled, checked, selected).
    ''' </summary>
    Private Shared Function f_bol_tiene(ByVal p_str_etiqueta As String, ByVal p_str_atributo As String) As Boolean
        Return Regex.IsMatch(p_str_etiqueta, "\s" & p_str_atributo & "(\s|=|/?>)", RegexOptions.IgnoreCase)
    End Function

End Class
