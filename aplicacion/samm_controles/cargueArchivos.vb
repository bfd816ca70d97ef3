Imports System.Data
Imports System.Web

Namespace samm_controles

    ''' <summary>
    ''' Componente que sube un archivo de hoja de cálculo y lee una de sus hojas.
    ''' </summary>
    Public Class cargueArchivos
        Inherits Componente

        ''' <summary>Ruta del archivo subido.</summary>
        Protected m_str_nombreArchivo As String = ""
        ''' <summary>Tabla destino del cargue (nombra el archivo de registro).</summary>
        Protected m_str_tabla As String = ""
        ''' <summary>Filas de la hoja leída.</summary>
        Protected m_dtt_archivo As DataTable

        ''' <summary>
        ''' Guarda el archivo enviado en la ruta dada; "" o el motivo.
        ''' </summary>
        Protected Function f_str_subirArchivo(ByVal p_str_ruta As String, ByVal p_obj_archivo As HttpPostedFile, ByVal p_str_extensiones As String) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Lee la hoja dada del archivo subido en m_dtt_archivo; "" o el motivo.
        ''' </summary>
        Protected Function f_str_cargarHoja(ByVal p_str_extensiones As String, ByVal p_str_hoja As String) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Escribe el texto en el archivo dado; "" o el motivo.
        ''' </summary>
        Protected Function f_str_guardarArchivoPlano(ByVal p_str_ruta As String, ByVal p_str_texto As String) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Quita de m_dtt_archivo las filas vacías.
        ''' </summary>
        Protected Sub s_removerFilasVacias()
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
