Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Miscelanea

        ''' <summary>
        ''' Valores de una columna unidos por el separador.
        ''' </summary>
        Public Shared Function f_str_campoToComas(ByVal p_dtt_tabla As DataTable, ByVal p_str_columna As String, ByVal p_str_separador As String) As String
            Return String.Join(p_str_separador, From l_dri_fila As DataRow In p_dtt_tabla.Rows Select l_str_valor = l_dri_fila(p_str_columna).ToString())
        End Function

        ''' <summary>
        ''' Indica si el tipo es el de DBNull.
        ''' </summary>
        Public Shared Function f_bol_esDBNULL(ByVal p_obj_tipo As Type) As Boolean
            Return p_obj_tipo Is GetType(DBNull)
        End Function

        ''' <summary>
        ''' Lista de los valores de un texto separado por comas (sin los vacíos).
        ''' </summary>
        Public Shared Function f_strV_crearLista(ByVal p_str_lista As String) As String()
            Return (p_str_lista & "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

    End Class

End Namespace
