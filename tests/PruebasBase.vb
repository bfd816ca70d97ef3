Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' La pila completa: compilación, Mono, el compilador de marcado y el servidor.
''' </summary>
Public Class PruebasBase

    <Fact>
    Public Sub FormularioDeContratoMuestraSuId()
        Datos.s_preparar()
        Dim l_obj_contrato As New cnt_contrato(1)
        Assert.Equal("", l_obj_contrato.f_strInsertar("", "1", Nothing))
        Assert.Contains("Contrato " & l_obj_contrato.a_int_id & " ", f_str_obtener("forms/cnt/cnt_contrato.aspx?id=" & l_obj_contrato.a_int_id))
    End Sub

End Class
