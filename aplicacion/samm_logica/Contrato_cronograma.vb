Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Contrato

#Region "Generación de visitas"

        ''' <summary>
        ''' Periodo en días que rige un tempario: sus días, o sus horas sobre el promedio de horas por día
        ''' cuando el equipo maneja horómetro y tiene promedio; si aplican ambos, el menor. p_str_motivo dice
        ''' cuál rige: "periodoDias" o "periodohoras" ("" y periodo 0 si ninguno).
        ''' </summary>
        Public Shared Function f_dbl_calcularPeriodo(ByVal p_obj_manejaHorometro As Object, ByVal p_obj_periodoDias As Object, ByVal p_obj_periodoHoras As Object, ByVal p_obj_promedioHoras As Object, ByRef p_str_motivo As String) As Double
            Dim l_dbl_dias As Double = f_dbl_numero(p_obj_periodoDias)
            Dim l_dbl_horas As Double = 0
            If f_bol_valor(p_obj_manejaHorometro) AndAlso f_dbl_numero(p_obj_promedioHoras) > 0 Then
                l_dbl_horas = f_dbl_numero(p_obj_periodoHoras) / f_dbl_numero(p_obj_promedioHoras)
            End If
            p_str_motivo = ""
            If l_dbl_horas > 0 AndAlso (l_dbl_dias <= 0 OrElse l_dbl_horas < l_dbl_dias) Then
                p_str_motivo = "periodohoras"
                Return l_dbl_horas
            ElseIf l_dbl_dias > 0 Then
                p_str_motivo = "periodoDias"
                Return l_dbl_dias
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Genera las visitas (cnt_visitaFija) de cada equipo afiliado a la estrategia p_obj_detalle hasta el fin
        ''' del contrato, cada una con su horómetro estimado (lectura + promedio × días); "" o una clave de
        ''' res_etiquetas_ort. Por trabajo: cada tempario del equipo (p_dtt_temparios) desde su última fecha
        ''' ("ultimo"; sin ella, la fecha de afiliación) cada periodo (f_dbl_calcularPeriodo), cíclico o una vez; si
        ''' la primera ya venció, va al inicio; con incluirMenores (de la estrategia y del tempario mayor) no se crea
        ''' la visita que coincide en fecha con la de un tempario de periodo mayor. Periódicas (frecuencia 1: cada
        ''' cadaN semanas el día dia, 1 = domingo; 2: cada cadaN meses el día número dia (estrategia 0) o el enésimo
        ''' día dia del mes (estrategia 1 a 4; 5 = el último)) con el tempario p_int_idTempario (menor que 0: el de
        ''' la estrategia; 0: el de periodo menor del equipo). aproximarA son días: la visita por trabajo que queda a
        ''' esa distancia o menos de una periódica pasa a la fecha de esta (0: no se aproxima).
        ''' La afiliación pasa True, -1, Date.MinValue, False, 0, False; los ajustes y la renovación varían:
        ''' p_bol_nuevas False no repite una visita que ya existe (mismo equipo del contrato, tempario y fecha);
        ''' p_int_idContratoEquipo mayor que 0, solo ese equipo del contrato; p_dat_desde, solo visitas posteriores;
        ''' p_bol_ajuste desactiva antes las visitas de la estrategia posteriores a p_dat_desde sin orden de trabajo
        ''' (con p_bol_ajustarManuales también las manuales); p_dbl_horometro mayor que 0 es la lectura en
        ''' p_dat_desde de la que se estima el horómetro (0: la última lectura del equipo).
        ''' </summary>
        Public Function f_str_generarVisitas(ByVal p_obj_detalle As cnt_contratoDetalleVisita, ByVal p_int_idTempario As Integer, ByVal p_dtt_equipos As DataTable, ByVal p_dtt_temparios As DataTable, ByVal p_bol_nuevas As Boolean, ByVal p_int_idContratoEquipo As Integer, ByVal p_dat_desde As Date, ByVal p_str_eidTempario As String, ByVal p_str_eidContrato As String, ByVal p_str_licencia As String, ByVal p_bol_ajuste As Boolean, ByVal p_int_idUsuario As Integer, ByVal p_dbl_horometro As Double, ByVal p_bol_ajustarManuales As Boolean) As String
            Dim l_dtt_contrato As DataTable = tablas.f_dtt_ejecutarcomando("SELECT d.id_contrato, d.[id_catalogo.tempario] AS tempario, c.fechaInicio_ff, c.fechaFin_ff FROM cnt_contratoDetalleVisita d INNER JOIN cnt_contrato c ON c.id = d.id_contrato WHERE d.id = @p0", p_obj_detalle.a_int_id)
            Dim l_int_frecuencia As Integer = p_obj_detalle.a_int_frecuencia
            Dim l_int_dia As Integer = p_obj_detalle.a_int_dia
            Dim l_int_estrategia As Integer = p_obj_detalle.a_int_estrategia
            ' Por trabajo y/o periódica, con cadaN, día y estrategia en su rango
            If l_dtt_contrato.Rows.Count = 0 OrElse Not (p_obj_detalle.a_bol_porTrabajo OrElse l_int_frecuencia > 0) OrElse
                (l_int_frecuencia > 0 AndAlso (l_int_frecuencia > enu_frecuenciaGeneracion.mensual OrElse p_obj_detalle.a_dbl_cadaN <= 0 OrElse l_int_dia < 1 OrElse
                 l_int_dia > If(l_int_frecuencia = enu_frecuenciaGeneracion.mensual AndAlso l_int_estrategia = enu_estrategiaVisita.numeroDia, 31, 7) OrElse (l_int_frecuencia = enu_frecuenciaGeneracion.mensual AndAlso (l_int_estrategia < 0 OrElse l_int_estrategia > enu_estrategiaVisita.ultimo)))) Then
                Return "estrategiaInvalida"
            End If
            If p_dtt_equipos Is Nothing OrElse p_dtt_equipos.Rows.Count = 0 Then Return "sinEquipos"

            Dim l_dri_contrato As DataRow = l_dtt_contrato.Rows(0)
            Dim l_dat_fin As Date = CDate(l_dri_contrato("fechaFin_ff")).Date
            Dim l_dat_inicio As Date = CDate(l_dri_contrato("fechaInicio_ff")).Date
            If p_obj_detalle.a_dat_fecha_ff > l_dat_inicio Then l_dat_inicio = p_obj_detalle.a_dat_fecha_ff.Date
            If l_dat_fin < l_dat_inicio Then Return "contratoSinVigencia"
            If p_int_idTempario < 0 Then p_int_idTempario = CInt(l_dri_contrato("tempario"))
            Dim l_lst_periodicas As List(Of Date) = f_lst_fechasPeriodicas(p_obj_detalle, l_dat_inicio, l_dat_fin)

            ' Primero se calculan las visitas de todos los equipos; se escribe solo si ninguno falla
            Dim l_dtt_plan As New DataTable
            With l_dtt_plan.Columns
                .Add("id_contratoEquipo", GetType(Integer)) : .Add("tempario", GetType(Integer)) : .Add("fecha", GetType(Date))
                .Add("esPorTrabajo", GetType(Boolean)) : .Add("periodo", GetType(Double)) : .Add("incluyeMenores", GetType(Boolean)) : .Add("horometro", GetType(Double))
            End With
            Dim l_lst_contratoEquipos As New List(Of Integer)
            For Each l_dri_equipo As DataRow In p_dtt_equipos.Rows
                Dim l_int_idEquipo As Integer = CInt(l_dri_equipo("id_equipo"))
                Dim l_dbl_promedio As Double = f_dbl_numero(l_dri_equipo("promedio"))
                Dim l_dtt_ce As DataTable = tablas.f_dtt_ejecutarcomando("SELECT ce.id, ce.fecha_ff, e.horometroActual, e.ultimaLectura_fh, e.[cat_catalogo.equipo_manejaHorometro] AS manejaHorometro FROM cnt_contratoEquipo ce INNER JOIN view_equ_equipo e ON e.id = ce.id_equipo " &
                    "WHERE ce.active = 1 AND ce.id_contrato = @p0 AND ce.id_equipo = @p1 AND (@p2 <= 0 OR ce.id = @p2) ORDER BY CASE WHEN ce.id_contratoDetalleVisita = @p3 THEN 0 ELSE 1 END, ce.id", l_dri_contrato("id_contrato"), l_int_idEquipo, p_int_idContratoEquipo, p_obj_detalle.a_int_id)
                If l_dtt_ce.Rows.Count = 0 Then Continue For
                Dim l_dri_ce As DataRow = l_dtt_ce.Rows(0)
                Dim l_int_ce As Integer = CInt(l_dri_ce("id"))
                l_lst_contratoEquipos.Add(l_int_ce)
                Dim l_dat_afiliacion As Date = If(CDate(l_dri_ce("fecha_ff")) > #1/1/1900#, CDate(l_dri_ce("fecha_ff")).Date, l_dat_inicio)
                Dim l_int_primera As Integer = l_dtt_plan.Rows.Count
                Dim l_int_temparioPeriodica As Integer = p_int_idTempario
                Dim l_dbl_menor As Double = Double.MaxValue

                For Each l_dri_tempario As DataRow In p_dtt_temparios.Rows
                    If CInt(l_dri_tempario("id_equipo")) <> l_int_idEquipo Then Continue For
                    Dim l_str_motivo As String = ""
                    Dim l_dbl_periodo As Double = f_dbl_calcularPeriodo(l_dri_ce("manejaHorometro"), l_dri_tempario("periodoDias"), l_dri_tempario("periodoHoras"), l_dbl_promedio, l_str_motivo)
                    If p_int_idTempario = 0 AndAlso l_dbl_periodo > 0 AndAlso l_dbl_periodo < l_dbl_menor Then
                        l_dbl_menor = l_dbl_periodo
                        l_int_temparioPeriodica = CInt(l_dri_tempario("id"))
                    End If
                    If Not p_obj_detalle.a_bol_porTrabajo Then Continue For
                    If l_dbl_periodo <= 0 Then Return "temparioSinPeriodo"
                    Dim l_dat_ancla As Date = l_dat_afiliacion
                    If IsDate(l_dri_tempario("ultimo")) AndAlso CDate(l_dri_tempario("ultimo")) > #1/1/1900# Then l_dat_ancla = CDate(l_dri_tempario("ultimo")).Date
                    If l_dat_ancla.AddDays(l_dbl_periodo) < l_dat_inicio Then l_dat_ancla = l_dat_inicio.AddDays(-l_dbl_periodo)
                    Dim l_int_n As Integer = 1
                    Dim l_dat_fecha As Date = l_dat_ancla.AddDays(l_dbl_periodo).Date
                    While l_dat_fecha <= l_dat_fin AndAlso (l_int_n = 1 OrElse f_bol_valor(l_dri_tempario("esCiclico")))
                        Dim l_dat_visita As Date = f_dat_aproximar(l_dat_fecha, l_lst_periodicas, p_obj_detalle.a_int_aproximarA)
                        If l_dat_visita > p_dat_desde Then l_dtt_plan.Rows.Add(l_int_ce, CInt(l_dri_tempario("id")), l_dat_visita, True, l_dbl_periodo, f_bol_valor(l_dri_tempario("incluirMenores")), 0)
                        l_int_n += 1
                        l_dat_fecha = l_dat_ancla.AddDays(l_int_n * l_dbl_periodo).Date
                    End While
                Next

                ' Sombreado: la visita que coincide en fecha con la de un tempario mayor que incluye los menores no se crea
                If p_obj_detalle.a_bol_incluirMenores Then
                    For l_int_i As Integer = l_dtt_plan.Rows.Count - 1 To l_int_primera Step -1
                        Dim l_dri_menor As DataRow = l_dtt_plan.Rows(l_int_i)
                        For l_int_j As Integer = l_int_primera To l_dtt_plan.Rows.Count - 1
                            Dim l_dri_mayor As DataRow = l_dtt_plan.Rows(l_int_j)
                            If CBool(l_dri_mayor("incluyeMenores")) AndAlso CDbl(l_dri_mayor("periodo")) > CDbl(l_dri_menor("periodo")) AndAlso CDate(l_dri_mayor("fecha")) = CDate(l_dri_menor("fecha")) Then
                                l_dtt_plan.Rows.RemoveAt(l_int_i)
                                Exit For
                            End If
                        Next
                    Next
                End If
                For Each l_dat_fecha As Date In l_lst_periodicas
                    If l_dat_fecha > p_dat_desde Then l_dtt_plan.Rows.Add(l_int_ce, l_int_temparioPeriodica, l_dat_fecha, False, 0, False, 0)
                Next

                ' Horómetro estimado desde la lectura dada o la última del equipo (sin horómetro no avanza)
                If Not f_bol_valor(l_dri_ce("manejaHorometro")) Then l_dbl_promedio = 0
                Dim l_dbl_lectura As Double = If(p_dbl_horometro > 0, p_dbl_horometro, CDbl(l_dri_ce("horometroActual")))
                Dim l_dat_lectura As Date = If(p_dbl_horometro > 0, p_dat_desde, CDate(l_dri_ce("ultimaLectura_fh")))
                If l_dat_lectura <= #1/1/1900# Then l_dat_lectura = l_dat_inicio
                For l_int_i As Integer = l_int_primera To l_dtt_plan.Rows.Count - 1
                    l_dtt_plan.Rows(l_int_i)("horometro") = Math.Round(l_dbl_lectura + l_dbl_promedio * (CDate(l_dtt_plan.Rows(l_int_i)("fecha")) - l_dat_lectura.Date).TotalDays, 2)
                Next
            Next

            If p_bol_ajuste Then
                For Each l_int_ce As Integer In l_lst_contratoEquipos
                    tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET active = 0 WHERE active = 1 AND id_contratoEquipo = @p0 AND fecha_ff > @p1 AND [id_documento.ot] = 0 AND (id_contratoDetalleVisita = @p2 OR (@p3 = 1 AND id_contratoDetalleVisita = 0))", l_int_ce, p_dat_desde, p_obj_detalle.a_int_id, p_bol_ajustarManuales)
                Next
            End If
            Dim l_dic_textos As New Dictionary(Of Integer, String)
            For Each l_dri_visita As DataRow In l_dtt_plan.Rows
                Dim l_int_tempario As Integer = CInt(l_dri_visita("tempario"))
                If Not p_bol_nuevas AndAlso CLng(tablas.f_dtt_ejecutarcomando("SELECT COUNT(*) FROM cnt_visitaFija WHERE active = 1 AND id_contratoEquipo = @p0 AND [id_catalogo.tempario] = @p1 AND fecha_ff = @p2", l_dri_visita("id_contratoEquipo"), l_int_tempario, l_dri_visita("fecha")).Rows(0)(0)) > 0 Then Continue For
                If Not l_dic_textos.ContainsKey(l_int_tempario) Then
                    Dim l_dtt_nombre As DataTable = tablas.f_dtt_ejecutarcomando("SELECT [catalogo.tempario] FROM [cat_catalogo.tempario] WHERE id = @p0", l_int_tempario)
                    l_dic_textos(l_int_tempario) = If(l_dtt_nombre.Rows.Count > 0, CStr(l_dtt_nombre.Rows(0)(0)), samcore.Aplicacion.f_str_textoRecurso("res_etiquetas_ort", "visitaPeriodica"))
                End If
                Dim l_obj_visita As New cnt_visitaFija(p_int_idUsuario)
                l_obj_visita.a_int_id_contratoEquipo = CInt(l_dri_visita("id_contratoEquipo"))
                l_obj_visita.a_int_id_contratoDetalleVisita = p_obj_detalle.a_int_id
                l_obj_visita.a_int_id_catalogo_tempario = l_int_tempario
                l_obj_visita.a_dat_fecha_ff = CDate(l_dri_visita("fecha"))
                l_obj_visita.a_dbl_horometro = CDbl(l_dri_visita("horometro"))
                l_obj_visita.a_bol_esPorTrabajo = CBool(l_dri_visita("esPorTrabajo"))
                l_obj_visita.a_str_visitaFija = l_dic_textos(l_int_tempario)
                If l_obj_visita.f_strInsertar(p_str_licencia, p_str_eidContrato, Nothing) <> "" Then Return "errorGenerarVisitas"
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Fechas de las visitas periódicas de la estrategia entre el inicio y el fin: semanales desde el primer
        ''' día dia, o mensuales desde el primer mes cuya fecha no es anterior al inicio.
        ''' </summary>
        Private Shared Function f_lst_fechasPeriodicas(ByVal p_obj_detalle As cnt_contratoDetalleVisita, ByVal p_dat_inicio As Date, ByVal p_dat_fin As Date) As List(Of Date)
            Dim l_lst_fechas As New List(Of Date)
            If p_obj_detalle.a_int_frecuencia = enu_frecuenciaGeneracion.semanal Then
                Dim l_dat_fecha As Date = f_dat_diaSemana(p_dat_inicio, p_obj_detalle.a_int_dia)
                While l_dat_fecha <= p_dat_fin
                    l_lst_fechas.Add(l_dat_fecha)
                    l_dat_fecha = l_dat_fecha.AddDays(Math.Max(1, Math.Round(7 * p_obj_detalle.a_dbl_cadaN)))
                End While
            ElseIf p_obj_detalle.a_int_frecuencia = enu_frecuenciaGeneracion.mensual Then
                Dim l_dat_mes As New Date(p_dat_inicio.Year, p_dat_inicio.Month, 1)
                If f_dat_fechaDelMes(l_dat_mes, p_obj_detalle.a_int_dia, p_obj_detalle.a_int_estrategia) < p_dat_inicio Then l_dat_mes = l_dat_mes.AddMonths(1)
                While f_dat_fechaDelMes(l_dat_mes, p_obj_detalle.a_int_dia, p_obj_detalle.a_int_estrategia) <= p_dat_fin
                    l_lst_fechas.Add(f_dat_fechaDelMes(l_dat_mes, p_obj_detalle.a_int_dia, p_obj_detalle.a_int_estrategia))
                    l_dat_mes = l_dat_mes.AddMonths(CInt(Math.Max(1, Math.Round(p_obj_detalle.a_dbl_cadaN))))
                End While
            End If
            Return l_lst_fechas
        End Function

        ''' <summary>
        ''' Fecha de la visita mensual en el mes dado: el día número dia (el último si el mes no lo tiene) o el
        ''' enésimo día de la semana dia (el quinto que el mes no tiene es el último).
        ''' </summary>
        Friend Shared Function f_dat_fechaDelMes(ByVal p_dat_mes As Date, ByVal p_int_dia As Integer, ByVal p_int_estrategia As Integer) As Date
            If p_int_estrategia = enu_estrategiaVisita.numeroDia Then Return p_dat_mes.AddDays(Math.Min(p_int_dia, Date.DaysInMonth(p_dat_mes.Year, p_dat_mes.Month)) - 1)
            Dim l_dat_fecha As Date = f_dat_diaSemana(p_dat_mes, p_int_dia).AddDays(7 * (p_int_estrategia - 1))
            Return If(l_dat_fecha.Month = p_dat_mes.Month, l_dat_fecha, l_dat_fecha.AddDays(-7))
        End Function

        ''' <summary>
        ''' Primer día de la semana p_int_dia (1 = domingo ... 7 = sábado, como WeekdayName) en o después de la fecha.
        ''' </summary>
        Friend Shared Function f_dat_diaSemana(ByVal p_dat_fecha As Date, ByVal p_int_dia As Integer) As Date
            Return p_dat_fecha.AddDays((p_int_dia - 1 - CInt(p_dat_fecha.DayOfWeek) + 7) Mod 7)
        End Function

        ''' <summary>
        ''' La fecha periódica más cercana a no más de p_int_dias días de la fecha dada (la fecha misma si no hay).
        ''' </summary>
        Private Shared Function f_dat_aproximar(ByVal p_dat_fecha As Date, ByVal p_lst_periodicas As List(Of Date), ByVal p_int_dias As Integer) As Date
            Dim l_dat_resultado As Date = p_dat_fecha
            Dim l_dbl_distancia As Double = Double.MaxValue
            For Each l_dat_periodica As Date In p_lst_periodicas
                Dim l_dbl_dias As Double = Math.Abs((l_dat_periodica - p_dat_fecha).TotalDays)
                If l_dbl_dias <= p_int_dias AndAlso l_dbl_dias < l_dbl_distancia Then
                    l_dbl_distancia = l_dbl_dias
                    l_dat_resultado = l_dat_periodica
                End If
            Next
            Return l_dat_resultado
        End Function

        ''' <summary>
        ''' Número de un valor de una fila (0 si no lo es).
        ''' </summary>
        Private Shared Function f_dbl_numero(ByVal p_obj_valor As Object) As Double
            Return If(IsNumeric(p_obj_valor), CDbl(p_obj_valor), 0)
        End Function

        ''' <summary>
        ''' Bandera de un valor de una fila (False si está vacío).
        ''' </summary>
        Private Shared Function f_bol_valor(ByVal p_obj_valor As Object) As Boolean
            Return p_obj_valor IsNot Nothing AndAlso Not IsDBNull(p_obj_valor) AndAlso CStr(p_obj_valor) <> "" AndAlso CBool(p_obj_valor)
        End Function

#End Region

#Region "Ajustes del cronograma"

        ''' <summary>
        ''' Indica si el contrato tiene visitas con orden de trabajo después de la fecha dada.
        ''' </summary>
        Public Function f_bol_otsContrato(ByVal p_int_idContrato As Integer, ByVal p_dat_fecha As DateTime, ByVal p_str_eid As String) As Boolean
            Return CLng(tablas.f_dtt_ejecutarcomando("SELECT COUNT(*) FROM view_cnt_visitaFija WHERE active = 1 AND cnt_contratoEquipo_id_contrato = @p0 AND [id_documento.ot] > 0 AND fecha_ff > @p1 AND (@p2 = '' OR eid = @p2)", p_int_idContrato, p_dat_fecha, If(p_str_eid, "")).Rows(0)(0)) > 0
        End Function

        ''' <summary>
        ''' Ajusta las visitas del contrato a su nueva fecha de fin (ya guardada): alargado (p_int_ajustarFecha 1),
        ''' cada equipo afiliado recibe las visitas de su estrategia posteriores a su última visita generada hasta
        ''' el nuevo fin; acortado (0), se desactivan las visitas posteriores al fin sin orden de trabajo: las
        ''' generadas y, con p_bol_ajustarManuales, también las manuales.
        ''' </summary>
        Public Shared Sub s_ajustarCronogramaXContrato(ByVal p_obj_contrato As cnt_contrato, ByVal p_bol_ajustarManuales As Boolean, ByVal p_int_ajustarFecha As Integer, ByVal p_str_eidContratoEquipo As String, ByVal p_str_eidTempario As String, ByVal p_str_eidEquipo As String, ByVal p_str_licencia As String, ByVal p_int_idUsuario As Integer)
            If p_int_ajustarFecha = 1 Then
                Dim l_dtt_equipos As DataTable = tablas.f_dtt_ejecutarcomando("SELECT ce.id, (SELECT MAX(v.fecha_ff) FROM cnt_visitaFija v WHERE v.active = 1 AND v.id_contratoEquipo = ce.id AND v.id_contratoDetalleVisita > 0) AS ultima FROM cnt_contratoEquipo ce WHERE ce.active = 1 AND ce.id_contrato = @p0 AND ce.id_contratoDetalleVisita > 0", p_obj_contrato.a_int_id)
                For Each l_dri_equipo As DataRow In l_dtt_equipos.Rows
                    f_str_regenerar(CInt(l_dri_equipo("id")), p_int_idUsuario, p_bol_ajustarManuales, -1, If(IsDBNull(l_dri_equipo("ultima")), Date.MinValue, CDate(l_dri_equipo("ultima"))), #12/31/9999#, False, p_str_licencia, p_str_eidTempario, p_str_eidContratoEquipo)
                Next
            Else
                tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET active = 0 WHERE active = 1 AND [id_documento.ot] = 0 AND fecha_ff > @p1 AND (id_contratoDetalleVisita > 0 OR @p2 = 1) AND id_contratoEquipo IN (SELECT id FROM cnt_contratoEquipo WHERE id_contrato = @p0)", p_obj_contrato.a_int_id, p_obj_contrato.a_dat_fechaFin_ff, p_bol_ajustarManuales)
            End If
        End Sub

        ''' <summary>
        ''' Ajusta el cronograma desde una nueva lectura (fecha, promedio de horas por día y horómetro): el promedio
        ''' queda en el equipo del contrato y cada visita por trabajo de ese equipo posterior a la fecha sin orden de
        ''' trabajo (las manuales solo con p_bol_ajustarManuales) se recalcula: si la rige el horómetro (manual, o su
        ''' tempario por horas) toma la fecha en que la lectura llega a su horómetro al nuevo promedio (la de la
        ''' lectura si ya lo pasó); si la rigen los días conserva su fecha y se estima de nuevo su horómetro. La que
        ''' pasa del fin del contrato se desactiva.
        ''' </summary>
        Public Shared Sub s_ajustarCronograma(ByVal p_int_idVisita As Integer, ByVal p_int_idUsuario As Integer, ByVal p_dat_fecha As Date, ByVal p_dbl_promedio As Double, ByVal p_dbl_horometro As Double, ByVal p_bol_ajustarManuales As Boolean, ByVal p_str_licencia As String, ByVal p_str_eidTempario As String, ByVal p_str_eidEquipo As String, ByVal p_str_eidContrato As String)
            Dim l_obj_contratoEquipo As New cnt_contratoEquipo(New cnt_visitaFija(p_int_idVisita, -1).a_int_id_contratoEquipo, p_int_idUsuario)
            If l_obj_contratoEquipo.a_int_id = 0 OrElse p_dbl_promedio <= 0 OrElse p_dat_fecha <= #1/1/1900# Then Return
            l_obj_contratoEquipo.a_dbl_promedio = p_dbl_promedio
            l_obj_contratoEquipo.f_strActualizar()
            Dim l_dat_fin As Date = New cnt_contrato(l_obj_contratoEquipo.a_int_id_contrato, -1).a_dat_fechaFin_ff
            Dim l_dtt_visitas As DataTable = tablas.f_dtt_ejecutarcomando("SELECT v.id, v.fecha_ff, v.horometro, v.id_contratoDetalleVisita, IFNULL(t.periodoDias, 0) AS periodoDias, IFNULL(t.periodoHoras, 0) AS periodoHoras FROM cnt_visitaFija v LEFT JOIN [cat_catalogo.tempario] t ON t.id = v.[id_catalogo.tempario] " &
                "WHERE v.active = 1 AND v.esPorTrabajo = 1 AND v.[id_documento.ot] = 0 AND v.id_contratoEquipo = @p0 AND v.fecha_ff > @p1 AND (v.id_contratoDetalleVisita > 0 OR @p2 = 1)", l_obj_contratoEquipo.a_int_id, p_dat_fecha, p_bol_ajustarManuales)
            For Each l_dri_visita As DataRow In l_dtt_visitas.Rows
                Dim l_str_motivo As String = ""
                f_dbl_calcularPeriodo(True, l_dri_visita("periodoDias"), l_dri_visita("periodoHoras"), p_dbl_promedio, l_str_motivo)
                Dim l_dat_visita As Date = CDate(l_dri_visita("fecha_ff"))
                Dim l_dbl_horometro As Double = CDbl(l_dri_visita("horometro"))
                If CInt(l_dri_visita("id_contratoDetalleVisita")) = 0 OrElse l_str_motivo = "periodohoras" Then
                    l_dat_visita = p_dat_fecha.Date.AddDays(Math.Max(0, l_dbl_horometro - p_dbl_horometro) / p_dbl_promedio).Date
                Else
                    l_dbl_horometro = Math.Round(p_dbl_horometro + p_dbl_promedio * (l_dat_visita - p_dat_fecha.Date).TotalDays, 2)
                End If
                tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET fecha_ff = @p1, horometro = @p2, active = @p3 WHERE id = @p0", l_dri_visita("id"), l_dat_visita, l_dbl_horometro, l_dat_visita <= l_dat_fin)
            Next
        End Sub

        ''' <summary>
        ''' Ajusta por fecha el cronograma del equipo del contrato: sus visitas futuras sin orden de trabajo (las
        ''' manuales solo con p_bol_ajustarManuales) se desactivan y las de su estrategia se generan de nuevo desde
        ''' hoy; cada tempario sigue desde su última visita que queda (hasta hoy o con orden de trabajo).
        ''' p_int_idTempario es el de las visitas periódicas (-1: el de la estrategia).
        ''' </summary>
        Public Shared Sub s_ajustarCronograma(ByVal p_obj_contratoEquipo As cnt_contratoEquipo, ByVal p_int_idUsuario As Integer, ByVal p_bol_ajustarManuales As Boolean, ByVal p_int_idTempario As Integer, ByVal p_str_licencia As String, ByVal p_str_eidTempario As String, ByVal p_str_eidEquipo As String, ByVal p_str_eidContrato As String)
            If p_obj_contratoEquipo Is Nothing OrElse p_obj_contratoEquipo.a_int_id = 0 Then Return
            f_str_regenerar(p_obj_contratoEquipo.a_int_id, p_int_idUsuario, p_bol_ajustarManuales, p_int_idTempario, Date.Today, Date.Today, True, p_str_licencia, p_str_eidTempario, p_str_eidContrato)
        End Sub

        ''' <summary>
        ''' Genera otra vez, por f_str_generarVisitas, las visitas de la estrategia del equipo del contrato
        ''' posteriores a p_dat_desde, con los temparios de sus visitas generadas; cada uno desde su última visita
        ''' hasta p_dat_corte o con orden de trabajo (un tempario no cíclico que ya la tuvo no se repite).
        ''' </summary>
        Private Shared Function f_str_regenerar(ByVal p_int_idContratoEquipo As Integer, ByVal p_int_idUsuario As Integer, ByVal p_bol_ajustarManuales As Boolean, ByVal p_int_idTempario As Integer, ByVal p_dat_desde As Date, ByVal p_dat_corte As Date, ByVal p_bol_ajuste As Boolean, ByVal p_str_licencia As String, ByVal p_str_eidTempario As String, ByVal p_str_eidContrato As String) As String
            Dim l_dtt_equipos As DataTable = tablas.f_dtt_ejecutarcomando("SELECT promedio, id_equipo, id_contratoDetalleVisita FROM cnt_contratoEquipo WHERE id = @p0 AND id_contratoDetalleVisita > 0", p_int_idContratoEquipo)
            If l_dtt_equipos.Rows.Count = 0 Then Return ""
            Dim l_dtt_temparios As DataTable = tablas.f_dtt_ejecutarcomando("SELECT t.id, ce.id_equipo, t.periodoDias, t.periodoHoras, t.esCiclico, t.modoAjuste, t.incluirMenores, " &
                "(SELECT MAX(u.fecha_ff) FROM cnt_visitaFija u WHERE u.active = 1 AND u.id_contratoEquipo = ce.id AND u.[id_catalogo.tempario] = t.id AND (u.fecha_ff <= @p1 OR u.[id_documento.ot] > 0)) AS ultimo " &
                "FROM [cat_catalogo.tempario] t INNER JOIN cnt_contratoEquipo ce ON ce.id = @p0 " &
                "WHERE t.id IN (SELECT v.[id_catalogo.tempario] FROM cnt_visitaFija v WHERE v.active = 1 AND v.id_contratoEquipo = @p0 AND v.id_contratoDetalleVisita > 0)", p_int_idContratoEquipo, p_dat_corte)
            For Each l_dri_hecho As DataRow In l_dtt_temparios.Select("esCiclico = false AND ultimo IS NOT NULL")
                l_dtt_temparios.Rows.Remove(l_dri_hecho)
            Next
            Dim l_obj_detalle As New cnt_contratoDetalleVisita(CInt(l_dtt_equipos.Rows(0)("id_contratoDetalleVisita")), p_int_idUsuario)
            Return New Contrato().f_str_generarVisitas(l_obj_detalle, p_int_idTempario, l_dtt_equipos, l_dtt_temparios, False, p_int_idContratoEquipo, p_dat_desde, p_str_eidTempario, p_str_eidContrato, p_str_licencia, p_bol_ajuste, p_int_idUsuario, 0, p_bol_ajustarManuales)
        End Function

        ''' <summary>
        ''' Indica si se puede crear la orden de trabajo de la visita: su contrato tiene subtipo de OT y ella no
        ''' tiene orden de trabajo.
        ''' </summary>
        Public Shared Function f_bol_validarCrear_OT(ByVal p_obj_visita As cnt_visitaFija) As Boolean
            If p_obj_visita Is Nothing OrElse p_obj_visita.a_int_id_documento_ot > 0 Then Return False
            Return New cnt_contrato(New cnt_contratoEquipo(p_obj_visita.a_int_id_contratoEquipo, -1).a_int_id_contrato, -1).a_int_id_subtipoDocumento > 0
        End Function

        ''' <summary>
        ''' Corre la visita sin orden de trabajo a la fecha dada (con p_bol_corrimiento o p_bol_siguientes) y, con
        ''' p_bol_siguientes, las visitas posteriores de su equipo del contrato sin orden de trabajo los mismos días,
        ''' registrando su fecha original (la de la visita misma la registra quien llama); "" o el motivo.
        ''' </summary>
        Public Shared Function f_str_ejecutarCorrimiento(ByVal p_bol_corrimiento As Boolean, ByVal p_bol_siguientes As Boolean, ByVal p_int_idVisita As Integer, ByVal p_int_idUsuario As Integer, ByVal p_dat_fecha As Date, ByVal p_str_licencia As String, ByVal p_str_eid As String) As String
            If Not p_bol_corrimiento AndAlso Not p_bol_siguientes Then Return ""
            Dim l_obj_visita As New cnt_visitaFija(p_int_idVisita, p_int_idUsuario)
            If l_obj_visita.a_int_id = 0 OrElse p_dat_fecha <= #1/1/1900# Then Return samcore.Aplicacion.f_str_textoRecurso("res_etiquetas_ort", "corrimientoInvalido")
            If l_obj_visita.a_int_id_documento_ot > 0 Then Return samcore.Aplicacion.f_str_textoRecurso("res_etiquetas_ort", "visitaConOT")
            Dim l_dat_original As Date = l_obj_visita.a_dat_fecha_ff
            l_obj_visita.a_dat_fecha_ff = p_dat_fecha.Date
            Dim l_str_mensaje As String = l_obj_visita.f_strActualizar()
            If l_str_mensaje <> "" OrElse Not p_bol_siguientes Then Return l_str_mensaje
            Try
                Dim l_str_siguientes As String = " WHERE active = 1 AND [id_documento.ot] = 0 AND id_contratoEquipo = @p1 AND fecha_ff > @p2 AND id <> @p3"
                tablas.f_lng_ejecutar("INSERT INTO cnt_corrimientoVisitaFija (eid, id_visitaFija, fechaOriginal_ff) SELECT @p0, id, fecha_ff FROM cnt_visitaFija" & l_str_siguientes, If(p_str_eid, ""), l_obj_visita.a_int_id_contratoEquipo, l_dat_original, l_obj_visita.a_int_id)
                tablas.f_lng_ejecutar("UPDATE cnt_visitaFija SET fecha_ff = DATE_ADD(fecha_ff, INTERVAL @p0 DAY)" & l_str_siguientes, (p_dat_fecha.Date - l_dat_original.Date).Days, l_obj_visita.a_int_id_contratoEquipo, l_dat_original, l_obj_visita.a_int_id)
            Catch ex As Exception
                Return ex.Message
            End Try
            Return ""
        End Function

#End Region

    End Class

End Namespace
