Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Equipo

        ''' <summary>
        ''' Indica si el catálogo de equipo dado maneja horómetro.
        ''' </summary>
        Public Shared Function f_bol_manejaHorometro(ByVal p_int_idCatalogoEquipo As Integer) As Boolean
            Return New cat_catalogo_equipo(p_int_idCatalogoEquipo, -1).a_bol_manejaHorometro
        End Function

        ''' <summary>
        ''' Lecturas vigentes del equipo (fecha_ff, horometro), de la más reciente a la más antigua.
        ''' </summary>
        Private Shared Function f_dtt_lecturas(ByVal p_int_idEquipo As Integer, ByVal p_str_eid As String) As DataTable
            Return tablas.f_dtt_ejecutarcomando("SELECT fecha_ff, horometro FROM equ_trazabilidad WHERE active = 1 AND id_equipo = @p0 AND (@p1 = '' OR eid = @p1) ORDER BY fecha_ff DESC, id DESC", p_int_idEquipo, If(p_str_eid, ""))
        End Function

        ''' <summary>
        ''' Horas por día entre dos lecturas (0 si no hay días entre ellas).
        ''' </summary>
        Private Shared Function f_dbl_horasDia(ByVal p_dat_desde As Date, ByVal p_dbl_desde As Double, ByVal p_dat_hasta As Date, ByVal p_dbl_hasta As Double) As Double
            Dim l_dbl_dias As Double = (p_dat_hasta - p_dat_desde).TotalDays
            Return If(l_dbl_dias > 0, (p_dbl_hasta - p_dbl_desde) / l_dbl_dias, 0)
        End Function

        ''' <summary>
        ''' Promedio de horas por día entre las dos últimas lecturas (de fechas distintas); 0 sin ellas.
        ''' </summary>
        Public Shared Function f_dbl_promedioUltimaTraza(ByVal p_int_idEquipo As Integer, ByVal p_str_eid As String) As Double
            Dim l_dtt_lecturas As DataTable = f_dtt_lecturas(p_int_idEquipo, p_str_eid)
            If l_dtt_lecturas.Rows.Count = 0 Then Return 0
            Dim l_dri_ultima As DataRow = l_dtt_lecturas.Rows(0)
            For Each l_dri_lectura As DataRow In l_dtt_lecturas.Rows
                If CDate(l_dri_lectura("fecha_ff")) < CDate(l_dri_ultima("fecha_ff")) Then
                    Return f_dbl_horasDia(CDate(l_dri_lectura("fecha_ff")), CDbl(l_dri_lectura("horometro")), CDate(l_dri_ultima("fecha_ff")), CDbl(l_dri_ultima("horometro")))
                End If
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Promedio de horas por día de la vida del equipo: desde su puesta en marcha (en 0 horas), o si
        ''' no la tiene desde su primera lectura, hasta su última lectura.
        ''' </summary>
        Public Shared Function f_dbl_promedioVida(ByVal p_int_idEquipo As Integer, ByVal p_str_eid As String) As Double
            Dim l_dtt_lecturas As DataTable = f_dtt_lecturas(p_int_idEquipo, p_str_eid)
            If l_dtt_lecturas.Rows.Count = 0 Then Return 0
            Dim l_dri_ultima As DataRow = l_dtt_lecturas.Rows(0)
            Dim l_dri_primera As DataRow = l_dtt_lecturas.Rows(l_dtt_lecturas.Rows.Count - 1)
            Dim l_dat_puestaMarcha As Date = New equ_equipo(p_int_idEquipo, -1).a_dat_fechaPuestaMarcha_fh
            If l_dat_puestaMarcha > #1/1/1900# Then
                Return f_dbl_horasDia(l_dat_puestaMarcha, 0, CDate(l_dri_ultima("fecha_ff")), CDbl(l_dri_ultima("horometro")))
            End If
            Return f_dbl_horasDia(CDate(l_dri_primera("fecha_ff")), CDbl(l_dri_primera("horometro")), CDate(l_dri_ultima("fecha_ff")), CDbl(l_dri_ultima("horometro")))
        End Function

        ''' <summary>
        ''' Valida una lectura del horómetro en una fecha: "" si es válida, o el texto del mensaje de
        ''' res_mensajes fechaInvalida (sin fecha), horometroMenorAnterior (es menor que una lectura
        ''' anterior o del mismo momento) u horometroMayorPosterior (es mayor que una lectura posterior).
        ''' </summary>
        Public Shared Function f_str_horometroValido(ByVal p_dbl_horometro As Double, ByVal p_int_idEquipo As Integer, ByVal p_dat_fecha As Date) As String
            If p_dat_fecha <= #1/1/1900# Then Return samcore.Aplicacion.f_str_textoRecurso("res_mensajes", "fechaInvalida")
            Dim l_dtt_lecturas As DataTable = f_dtt_lecturas(p_int_idEquipo, "")
            For Each l_dri_lectura As DataRow In l_dtt_lecturas.Rows
                If CDate(l_dri_lectura("fecha_ff")) <= p_dat_fecha AndAlso CDbl(l_dri_lectura("horometro")) > p_dbl_horometro Then Return samcore.Aplicacion.f_str_textoRecurso("res_mensajes", "horometroMenorAnterior")
                If CDate(l_dri_lectura("fecha_ff")) > p_dat_fecha AndAlso CDbl(l_dri_lectura("horometro")) < p_dbl_horometro Then Return samcore.Aplicacion.f_str_textoRecurso("res_mensajes", "horometroMayorPosterior")
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Registra el movimiento (lectura) del equipo, salvo que ya exista esa misma lectura, y guarda
        ''' el equipo con su promedio y con la lectura más reciente como horómetro actual; "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_regMovimiento(ByVal p_obj_movimiento As equ_trazabilidad, ByVal p_obj_equipo As equ_equipo, ByVal p_str_licencia As String, ByVal p_str_eid As String) As String
            Dim l_str_mensaje As String = ""
            Dim l_dtt_igual As DataTable = tablas.f_dtt_ejecutarcomando("SELECT id FROM equ_trazabilidad WHERE active = 1 AND id_equipo = @p0 AND fecha_ff = @p1 AND horometro = @p2", p_obj_movimiento.a_int_id_equipo, p_obj_movimiento.a_dat_fecha_ff, p_obj_movimiento.a_dbl_horometro)
            If l_dtt_igual.Rows.Count = 0 Then
                l_str_mensaje = p_obj_movimiento.f_strInsertar(p_str_licencia, p_str_eid, Nothing)
                If l_str_mensaje <> "" Then Return l_str_mensaje
            End If
            Dim l_dtt_lecturas As DataTable = f_dtt_lecturas(p_obj_equipo.a_int_id, "")
            If l_dtt_lecturas.Rows.Count > 0 Then
                p_obj_equipo.a_dat_ultimaLectura_fh = CDate(l_dtt_lecturas.Rows(0)("fecha_ff"))
                p_obj_equipo.a_dbl_horometroActual = CDbl(l_dtt_lecturas.Rows(0)("horometro"))
            End If
            Return p_obj_equipo.f_strActualizar(Nothing)
        End Function

        ''' <summary>
        ''' Ids de los temparios vigentes del catálogo del equipo separados por comas ("" si no tiene);
        ''' con p_bol_soloProyectables, solo los que se proyectan.
        ''' </summary>
        Public Shared Function f_str_tempariosXEquipo(ByVal p_int_idEquipo As Integer, ByVal p_str_eid As String, ByVal p_int_idUsuario As Integer, ByVal p_bol_soloProyectables As Boolean) As String
            Dim l_dtt_temparios As DataTable = tablas.f_dtt_ejecutarcomando(
                "SELECT DISTINCT t.id FROM [cat_catalogo.equipo_catalogo.tempario] ct " &
                "INNER JOIN equ_equipo e ON e.[id_catalogo.equipo] = ct.[id_catalogo.equipo] " &
                "INNER JOIN [cat_catalogo.tempario] t ON t.id = ct.[id_catalogo.tempario] AND t.active = 1 " &
                "WHERE ct.active = 1 AND e.id = @p0 AND (@p1 = '' OR ct.eid = @p1) AND (@p2 = 0 OR t.proyectar = 1) ORDER BY t.id",
                p_int_idEquipo, If(p_str_eid, ""), p_bol_soloProyectables)
            Return Miscelanea.f_str_campoToComas(l_dtt_temparios, "id", ",")
        End Function

    End Class

End Namespace
