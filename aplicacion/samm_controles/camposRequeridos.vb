Imports System.Data
Imports capadatos.samm_datos

Namespace samm_controles

    ''' <summary>
    ''' Columnas obligatorias de cada tipo de documento.
    ''' </summary>
    Public Class camposRequeridos

        ''' <summary>
        ''' Filas columna / requerido del tipo de documento dado.
        ''' </summary>
        Public Shared Function f_dtt_document(ByVal p_int_idTipoDocumento As Integer) As DataTable
            Return tablas.f_dtt_ejecutarcomando("SELECT columna, requerido FROM gen_campoRequerido WHERE active = 1 AND id_tipoDocumento = @p0", p_int_idTipoDocumento)
        End Function

    End Class

End Namespace
