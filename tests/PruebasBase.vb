Imports Xunit

''' <summary>
''' La pila completa: compilación, Mono, el compilador de marcado y el servidor.
''' </summary>
Public Class PruebasBase

    <Fact>
    Public Sub FormularioDeContratoMuestraSuId()
        Assert.Contains("Contrato 7", f_str_obtener("forms/cnt/cnt_contrato.aspx?id=7"))
    End Sub

End Class
