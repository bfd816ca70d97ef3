Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Aplicacion

        ''' <summary>
        ''' Valor de un parámetro general de la empresa en gen_config ("" si no está).
        ''' </summary>
        Public Shared Function f_str_parametroGeneral(ByVal p_str_parametro As String, ByVal p_str_modulo As String, ByVal p_str_eid As String) As String
            Dim l_dtt_parametro As DataTable = tablas.f_dtt_ejecutarcomando("SELECT valor FROM gen_config WHERE active = 1 AND parametro = @p0 AND modulo = @p1 AND (@p2 = '' OR eid = @p2)", p_str_parametro, p_str_modulo, If(p_str_eid, ""))
            Return If(l_dtt_parametro.Rows.Count = 0, "", CStr(l_dtt_parametro.Rows(0)("valor")))
        End Function

    End Class

End Namespace
