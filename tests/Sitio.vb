Imports System.Net.Http

''' <summary>
''' Acceso HTTP al sitio que corre en 127.0.0.1:8080.
''' </summary>
Public Module Sitio

    ''' <summary>
    ''' Dirección base del sitio.
    ''' </summary>
    Public Const c_str_base As String = "http://127.0.0.1:8080/"

    ''' <summary>
    ''' Un navegador con script: a él la página le da la validación en el cliente.
    ''' </summary>
    Public Const c_str_navegador As String = "Mozilla/5.0 (X11; Linux x86_64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/120.0 Safari/537.36"

    ''' <summary>
    ''' Cuerpo de la página pedida con GET (falla si la respuesta no es 200).
    ''' </summary>
    Public Function f_str_obtener(ByVal p_str_ruta As String) As String
        Using l_obj_cliente As New HttpClient()
            Dim l_obj_respuesta As HttpResponseMessage = l_obj_cliente.GetAsync(c_str_base & p_str_ruta).Result
            Dim l_str_cuerpo As String = l_obj_respuesta.Content.ReadAsStringAsync().Result
            If Not l_obj_respuesta.IsSuccessStatusCode Then Throw New Exception(CInt(l_obj_respuesta.StatusCode) & ": " & l_str_cuerpo)
            Return l_str_cuerpo
        End Using
    End Function

End Module
