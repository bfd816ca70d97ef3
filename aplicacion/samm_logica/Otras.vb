Imports capadatos.samm_datos

Namespace samm_logica

    ''' <summary>
    ''' Parámetros y validaciones de la aplicación.
    ''' </summary>
    Public Class Aplicacion

        ''' <summary>
        ''' Caracteres válidos en las cajas de valores numéricos.
        ''' </summary>
        Public Shared Function f_str_validarCaracteres() As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Valor de un parámetro general de la empresa.
        ''' </summary>
        Public Shared Function f_str_parametroGeneral(ByVal p_str_parametro As String, ByVal p_str_modulo As String, ByVal p_str_eid As String) As String
            Throw New NotImplementedException()
        End Function

    End Class

    ''' <summary>
    ''' Documentos: ítems y totales.
    ''' </summary>
    Public Class Documento

        ''' <summary>
        ''' Agrega los repuestos de la visita como ítems de la orden; "" o el motivo.
        ''' </summary>
        Public Function f_str_insertarItemContrato(ByVal p_obj_visita As cnt_visitaFija, ByVal p_obj_ot As doc_documento_ot, ByVal p_str_licencia As String, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Guarda el detalle del documento; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_guardarDetalleDocumento(ByVal p_int_idDocumento As Integer, ByVal p_str_licencia As String, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer, ByVal p_int_idTipoDocumento As Integer) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Totaliza el documento desde sus ítems; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_totalizarDocumento(ByVal p_int_idDocumento As Integer, ByVal p_bol_guardar As Boolean, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer) As String
            Throw New NotImplementedException()
        End Function

    End Class

    ''' <summary>
    ''' Permisos del rol.
    ''' </summary>
    Public Class Seguridad

        ''' <summary>
        ''' Carga los permisos del rol.
        ''' </summary>
        Public Sub s_setPermisos(ByVal p_int_idRol As Integer)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Indica si el rol cargado tiene permiso para la acción sobre el objeto.
        ''' </summary>
        Public Function f_bln_tienePermiso(ByVal p_str_objeto As String, ByVal p_str_accion As String) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

    ''' <summary>
    ''' Claves de las preferencias del usuario.
    ''' </summary>
    Public Enum enu_preferencias
        cnt_subtipoDocumento
        verAutomaticamente2
    End Enum

    ''' <summary>
    ''' Claves de los parámetros generales.
    ''' </summary>
    Public Enum enu_config
        NumeroCifrasDecimales
    End Enum

    ''' <summary>
    ''' Frecuencia de generación de visitas periódicas.
    ''' </summary>
    Public Enum enu_frecuenciaGeneracion
        semanal = 1
        mensual = 2
    End Enum

    ''' <summary>
    ''' Estrategia de las visitas mensuales: 0 un número de día del mes; las demás un día de la semana del mes.
    ''' </summary>
    Public Enum enu_estrategiaVisita
        numeroDia = 0
        primero = 1
        segundo = 2
        tercero = 3
        cuarto = 4
        ultimo = 5
    End Enum

End Namespace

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
