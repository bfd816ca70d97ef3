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
            Dim l_dbl_valor As Double
            Return Double.TryParse(p_str_texto, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, l_dbl_valor)
        End Function

        ''' <summary>
        ''' DataSet desde su XML.
        ''' </summary>
        Public Shared Function ConvertXMLToDataSet(ByVal p_str_xml As String) As DataSet
            Dim l_dts_datos As New DataSet()
            If String.IsNullOrWhiteSpace(p_str_xml) Then Return l_dts_datos
            Using l_obj_lector As New IO.StringReader(p_str_xml)
                l_dts_datos.ReadXml(l_obj_lector)
            End Using
            Return l_dts_datos
        End Function

    End Class

End Namespace
