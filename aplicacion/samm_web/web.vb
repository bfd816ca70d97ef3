Imports System.Configuration
Imports System.Web
Imports capadatos.samm_datos

Namespace samm_web

    ''' <summary>
    ''' Datos de la sesión del usuario y utilidades de la aplicación web.
    ''' </summary>
    Public Module web

        ''' <summary>
        ''' Sustituto del ingreso (el ingreso no es parte de este programa): una sesión vacía toma
        ''' usuario, rol y empresa de los appSettings de web.config.
        ''' </summary>
        Private Function f_obj_sesion(ByVal p_str_clave As String) As Object
            Dim l_obj_sesion As SessionState.HttpSessionState = HttpContext.Current.Session
            If l_obj_sesion("idUsuario") Is Nothing Then
                l_obj_sesion("idUsuario") = CInt(ConfigurationManager.AppSettings("idUsuario"))
                l_obj_sesion("idRol") = ConfigurationManager.AppSettings("idRol")
                l_obj_sesion("eid") = ConfigurationManager.AppSettings("eid")
            End If
            Return l_obj_sesion(p_str_clave)
        End Function

        ''' <summary>
        ''' Id del usuario de la sesión.
        ''' </summary>
        Public Function f_int_usuarioActual() As Integer
            Return CInt(f_obj_sesion("idUsuario"))
        End Function

        ''' <summary>
        ''' Rol del usuario de la sesión.
        ''' </summary>
        Public Function f_str_rolActual() As String
            Return CStr(f_obj_sesion("idRol"))
        End Function

        ''' <summary>
        ''' Empresa de la sesión (la misma para toda tabla).
        ''' </summary>
        Public Function f_str_empresaActual(Optional ByVal p_str_tabla As String = "") As String
            Return CStr(f_obj_sesion("eid"))
        End Function

        ''' <summary>
        ''' Licencia de la aplicación, tal como está en la configuración.
        ''' </summary>
        Public Function f_str_licencia(Optional ByVal p_bol_completa As Boolean = False) As String
            Return ConfigurationManager.AppSettings("licencia") & ""
        End Function

        ''' <summary>
        ''' Dirección base del sitio, sin / al final (quien la usa agrega "/forms/...").
        ''' </summary>
        Public Function f_str_sitioWeb() As String
            Dim l_obj_solicitud As HttpRequest = HttpContext.Current.Request
            Return l_obj_solicitud.Url.GetLeftPart(UriPartial.Authority) & l_obj_solicitud.ApplicationPath.TrimEnd("/"c)
        End Function

        ''' <summary>
        ''' Texto de la clave dada en el archivo de recursos dado.
        ''' </summary>
        Public Function f_str_textoDesdeArchivoRecurso(ByVal p_str_archivo As String, ByVal p_str_clave As String) As String
            Return samcore.Aplicacion.f_str_textoRecurso(p_str_archivo, p_str_clave)
        End Function

        ''' <summary>
        ''' Preferencia del usuario de la sesión ("" si no la tiene).
        ''' </summary>
        Public Function f_str_leerPreferencia(ByVal p_str_clave As String) As String
            Dim l_dtt_preferencia As DataTable = tablas.f_dtt_ejecutarcomando("SELECT valor FROM seg_preferencia WHERE active = 1 AND id_usuario = @p0 AND clave = @p1", f_int_usuarioActual(), p_str_clave)
            Return If(l_dtt_preferencia.Rows.Count = 0, "", CStr(l_dtt_preferencia.Rows(0)("valor")))
        End Function

        ''' <summary>
        ''' Permiso del rol dado (como texto) para la acción sobre el objeto.
        ''' </summary>
        Public Function f_bol_permisoCronograma(ByVal p_str_rol As String, ByVal p_str_objeto As String, ByVal p_str_accion As String) As Boolean
            Return samm_logica.Contrato.f_bol_permisoCronograma(CInt(p_str_rol), p_str_objeto, p_str_accion)
        End Function

    End Module

End Namespace
