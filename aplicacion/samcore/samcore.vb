Imports System.Data
Imports System.Resources

Namespace samcore

    ''' <summary>
    ''' Textos de la aplicación.
    ''' </summary>
    Public Class Aplicacion

        ''' <summary>
        ''' Texto de la clave en el archivo de recursos dado (la clave misma si no está).
        ''' </summary>
        Public Shared Function f_str_textoRecurso(ByVal p_str_archivo As String, ByVal p_str_clave As String) As String
            Dim l_str_texto As String = Nothing
            Try
                Dim l_obj_recursos As New ResourceManager("Resources." & p_str_archivo.Trim(), GetType(Aplicacion).Assembly) With {.IgnoreCase = True}
                l_str_texto = l_obj_recursos.GetString(p_str_clave.Trim(), Globalization.CultureInfo.CurrentUICulture)
            Catch ex As MissingManifestResourceException
            End Try
            Return If(l_str_texto, p_str_clave)
        End Function

    End Class

    ''' <summary>
    ''' Diario técnico: reportes técnicos de órdenes de trabajo.
    ''' </summary>
    Public Interface IDiarioTecnico

        ''' <summary>
        ''' Crea el reporte técnico de las órdenes; "ok|&lt;id del reporte&gt;" o el motivo.
        ''' </summary>
        Function f_str_crearReporteTecnico(ByVal p_lst_idDocumentos As ArrayList, ByVal p_lst_idCatalogos As ArrayList, ByVal p_lst_idTerceros As ArrayList, ByVal p_dat_fecha As Date, ByVal p_dbl_horometro As Double, ByVal p_str_observacion As String, ByVal p_str_2 As String, ByVal p_str_3 As String, ByVal p_bol_1 As Boolean, ByVal p_bol_2 As Boolean, ByVal p_str_4 As String, ByVal p_str_5 As String, ByVal p_str_6 As String, ByVal p_str_7 As String, ByVal p_str_8 As String) As String

    End Interface

    ''' <summary>
    ''' Crea el diario técnico.
    ''' </summary>
    Public Class FabricaDiarioTecnico

        ''' <summary>
        ''' Diario técnico del usuario y la empresa.
        ''' </summary>
        Public Shared Function f_obj_obtenerDiario(ByVal p_int_idUsuario As Integer, ByVal p_str_eid As String, ByVal p_str_licencia As String) As IDiarioTecnico
            Return New DiarioTecnico(p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Contrato: proyección de visitas periódicas.
    ''' </summary>
    Public Interface IContrato

        ''' <summary>
        ''' Proyecta las visitas periódicas de cada fila; el registro de las filas.
        ''' </summary>
        Function f_str_proyectarVisitasPeriodicas(ByVal p_dtt_datos As DataTable, ByVal p_int_idUsuario As Integer, ByVal p_str_licencia As String, ByVal p_str_eid As String) As String

    End Interface

    ''' <summary>
    ''' Crea el contrato.
    ''' </summary>
    Public Class FabricaContrato

        ''' <summary>
        ''' Contrato de la versión dada.
        ''' </summary>
        Public Shared Function getContrato(ByVal p_str_version As String, ByVal p_str_2 As String, ByVal p_int_idUsuario As Integer) As IContrato
            Return New ProyeccionContrato()
        End Function

    End Class

End Namespace
