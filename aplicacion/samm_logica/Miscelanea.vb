Imports System.Data

Namespace samm_logica

    ''' <summary>
    ''' Utilidades generales.
    ''' </summary>
    Partial Public Class Miscelanea

        ''' <summary>
        ''' Indica si el texto es un número.
        ''' </summary>
        Public Shared Function EsNumero(ByVal p_str_texto As String) As Boolean
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' DataSet desde su XML.
        ''' </summary>
        Public Shared Function ConvertXMLToDataSet(ByVal p_str_xml As String) As DataSet
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
