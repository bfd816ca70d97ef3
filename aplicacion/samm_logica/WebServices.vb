Namespace samm_logica.samm_notificacion

    ''' <summary>
    ''' Llamadas a la API web de la aplicación.
    ''' </summary>
    Public Class WebServices

        ''' <summary>
        ''' Indica si la última llamada respondió con éxito.
        ''' </summary>
        Public m_bol_exitoso As Boolean

        ''' <summary>
        ''' Llama al método de la API y devuelve el cuerpo de la respuesta.
        ''' </summary>
        Public Function f_str_consumirSAMMAPI(ByVal p_str_metodo As String, ByVal p_str_ruta As String, ByVal p_str_cuerpo As String, ByVal p_bol_json As Boolean, ByVal p_str_autorizacion As String) As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
