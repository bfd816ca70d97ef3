Imports Xunit

''' <summary>
''' Los textos de los recursos incrustados en es-CO.
''' </summary>
Public Class PruebasRecursos

    ''' <summary>
    ''' Prepara la cultura es-CO.
    ''' </summary>
    Public Sub New()
        Datos.s_preparar()
    End Sub

    ''' <summary>
    ''' La propiedad tipada y la búsqueda por archivo dan el texto del .resx; una clave desconocida vuelve como la clave misma.
    ''' </summary>
    <Fact>
    Public Sub TextoDelRecursoOLaClave()
        Assert.Equal("Error al guardar", Resources.res_mensajes.errorGuardar)
        Assert.Equal("Presupuesto", samcore.Aplicacion.f_str_textoRecurso("res_campoGrilla", "cnt_contrato_sucursal_presupuesto"))
        Assert.Equal("claveDesconocida", samcore.Aplicacion.f_str_textoRecurso("res_campoGrilla", "claveDesconocida"))
    End Sub

End Class
