Imports System.Configuration
Imports System.IO
Imports System.Net

Namespace samm_logica.samm_notificacion

    ''' <summary>
    ''' Llamadas a la API web de la aplicación (dirección base en el appSetting "urlApiSAMM").
    ''' </summary>
    Public Class WebServices

        ''' <summary>
        ''' Indica si la última llamada respondió con éxito (código 2xx).
        ''' </summary>
        Public m_bol_exitoso As Boolean

        ''' <summary>
        ''' Llama al método de la API y devuelve el cuerpo de la respuesta (o el motivo si no respondió).
        ''' </summary>
        Public Function f_str_consumirSAMMAPI(ByVal p_str_metodo As String, ByVal p_str_ruta As String, ByVal p_str_cuerpo As String, ByVal p_bol_json As Boolean, ByVal p_str_autorizacion As String) As String
            m_bol_exitoso = False
            Try
                Dim l_obj_solicitud As HttpWebRequest = CType(WebRequest.Create(ConfigurationManager.AppSettings("urlApiSAMM").TrimEnd("/"c) & p_str_ruta), HttpWebRequest)
                l_obj_solicitud.Method = p_str_metodo
                l_obj_solicitud.Proxy = Nothing
                If Not String.IsNullOrEmpty(p_str_autorizacion) Then l_obj_solicitud.Headers(HttpRequestHeader.Authorization) = p_str_autorizacion
                If p_str_cuerpo IsNot Nothing AndAlso p_str_metodo.ToUpper() <> "GET" Then
                    l_obj_solicitud.ContentType = If(p_bol_json, "application/json; charset=utf-8", "text/plain; charset=utf-8")
                    Dim l_byt_cuerpo As Byte() = Text.Encoding.UTF8.GetBytes(p_str_cuerpo)
                    Using l_obj_flujo As Stream = l_obj_solicitud.GetRequestStream()
                        l_obj_flujo.Write(l_byt_cuerpo, 0, l_byt_cuerpo.Length)
                    End Using
                End If
                Using l_obj_respuesta As HttpWebResponse = CType(l_obj_solicitud.GetResponse(), HttpWebResponse)
                    m_bol_exitoso = True
                    Return f_str_leer(l_obj_respuesta)
                End Using
            Catch ex As WebException When ex.Response IsNot Nothing
                ' Respondió con un código de error: su cuerpo dice el motivo.
                Using l_obj_respuesta As WebResponse = ex.Response
                    Return f_str_leer(l_obj_respuesta)
                End Using
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Cuerpo de una respuesta.
        ''' </summary>
        Private Shared Function f_str_leer(ByVal p_obj_respuesta As WebResponse) As String
            Using l_obj_lector As New StreamReader(p_obj_respuesta.GetResponseStream(), Text.Encoding.UTF8)
                Return l_obj_lector.ReadToEnd()
            End Using
        End Function

    End Class

End Namespace
