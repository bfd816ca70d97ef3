Namespace Resources

    ''' <summary>
    ''' Textos de res_mensajes.
    ''' </summary>
    Public Class res_mensajes
        ''' <summary>
        ''' Every property of res_mensajes reads through this private helper, which fixes the
        ''' resource set to "res_mensajes", so each getter passes only its key and changing the set
        ''' name here moves all of them at once.
        ''' </summary>
        Private Shared Function f_str(ByVal p_str_clave As String) As String
            ' The lookup itself is done by samcore.Aplicacion.f_str_textoRecurso. Nothing is kept
            ' in this class, so every property access makes a fresh call and returns whatever that
            ' method yields at that moment.
            Return samcore.Aplicacion.f_str_textoRecurso("res_mensajes", p_str_clave)
        End Function
        ''' <summary>errorGuardar</summary>
        Public Shared ReadOnly Property errorGuardar As String
            Get
                ' The key is a literal that repeats the property name. Renaming the property does
                ' not change the key, so both must be edited together to keep pointing at the same
                ' entry.
                Return f_str("errorGuardar")
            End Get
        End Property
        ''' <summary>confirmarCambio</summary>
        Public Shared ReadOnly Property confirmarCambio As String
            Get
                Return f_str("confirmarCambio")
            End Get
        End Property
        ''' <summary>confirmarEliminacion</summary>
        Public Shared ReadOnly Property confirmarEliminacion As String
            Get
                Return f_str("confirmarEliminacion")
            End Get
        End Property
        ''' <summary>equipoEnContrato</summary>
        Public Shared ReadOnly Property equipoEnContrato As String
            Get
                Return f_str("equipoEnContrato")
            End Get
        End Property
        ''' <summary>equipoNoContrato</summary>
        Public Shared ReadOnly Property equipoNoContrato As String
            Get
                ' equipoEnContrato and equipoNoContrato are separate keys with separate lookups,
                ' so one text can change without the other.
                Return f_str("equipoNoContrato")
            End Get
        End Property
        ''' <summary>camposObligatorios</summary>
        Public Shared ReadOnly Property camposObligatorios As String
            Get
                Return f_str("camposObligatorios")
            End Get
        End Property
        ''' <summary>rangoInvalido</summary>
        Public Shared ReadOnly Property rangoInvalido As String
            Get
                Return f_str("rangoInvalido")
            End Get
        End Property
        ''' <summary>actualizacionSatisfactoria</summary>
        Public Shared ReadOnly Property actualizacionSatisfactoria As String
            Get
                Return f_str("actualizacionSatisfactoria")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Textos de res_metadata.
    ''' </summary>
    Public Class res_metadata
        ''' <summary>
        ''' This helper follows the same pattern as res_mensajes.f_str but is bound to the
        ''' "res_metadata" set, so a key with the same text in another set names a different entry.
        ''' </summary>
        Private Shared Function f_str(ByVal p_str_clave As String) As String
            Return samcore.Aplicacion.f_str_textoRecurso("res_metadata", p_str_clave)
        End Function
        ''' <summary>cnt_contrato_fechafin_ff</summary>
        Public Shared ReadOnly Property cnt_contrato_fechafin_ff As String
            Get
                ' Keys in this set keep a table_column form, such as cnt_contrato_fechafin_ff. The
                ' literal string is what is looked up, and it is never built from the property
                ' name at run time.
                Return f_str("cnt_contrato_fechafin_ff")
            End Get
        End Property
        ''' <summary>cnt_contratodetallevisita_dia</summary>
        Public Shared ReadOnly Property cnt_contratodetallevisita_dia As String
            Get
                Return f_str("cnt_contratodetallevisita_dia")
            End Get
        End Property
        ''' <summary>cat_catalogo_tempario_catalogo_tempario</summary>
        Public Shared ReadOnly Property cat_catalogo_tempario_catalogo_tempario As String
            Get
                ' "cat_catalogo_tempario_catalogo_tempario" goes to the lookup whole as one key.
                ' Nothing here splits it at the underscores.
                Return f_str("cat_catalogo_tempario_catalogo_tempario")
            End Get
        End Property
        ''' <summary>cnt_pagoscontrato_pagoscontrato</summary>
        Public Shared ReadOnly Property cnt_pagoscontrato_pagoscontrato As String
            Get
                Return f_str("cnt_pagoscontrato_pagoscontrato")
            End Get
        End Property
        ''' <summary>cnt_pagoscontrato_fecha_ff</summary>
        Public Shared ReadOnly Property cnt_pagoscontrato_fecha_ff As String
            Get
                Return f_str("cnt_pagoscontrato_fecha_ff")
            End Get
        End Property
        ''' <summary>cnt_pagoscontrato_valor</summary>
        Public Shared ReadOnly Property cnt_pagoscontrato_valor As String
            Get
                Return f_str("cnt_pagoscontrato_valor")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Textos de res_etiquetas_cnt.
    ''' </summary>
    Public Class res_etiquetas_cnt
        ''' <summary>
        ''' This is the third copy of the helper, bound to "res_etiquetas_cnt". Because each class
        ''' keeps its own private f_str, a property can only read from its own class's set.
        ''' </summary>
        Private Shared Function f_str(ByVal p_str_clave As String) As String
            Return samcore.Aplicacion.f_str_textoRecurso("res_etiquetas_cnt", p_str_clave)
        End Function
        ''' <summary>pop_contratoPagos</summary>
        Public Shared ReadOnly Property pop_contratoPagos As String
            Get
                ' Like every getter here, this one returns the lookup's result directly, with no
                ' fallback text of its own in this class.
                Return f_str("pop_contratoPagos")
            End Get
        End Property
        ''' <summary>pop_contratoRepuesto</summary>
        Public Shared ReadOnly Property pop_contratoRepuesto As String
            Get
                Return f_str("pop_contratoRepuesto")
            End Get
        End Property
        ''' <summary>pop_tiempoRespuesta</summary>
        Public Shared ReadOnly Property pop_tiempoRespuesta As String
            Get
                Return f_str("pop_tiempoRespuesta")
            End Get
        End Property
        ''' <summary>pop_contratoServicio</summary>
        Public Shared ReadOnly Property pop_contratoServicio As String
            Get
                ' A new text needs only another property of this shape with its key literal. No
                ' list of keys elsewhere in the class has to be updated.
                Return f_str("pop_contratoServicio")
            End Get
        End Property
    End Class

End Namespace
