Imports System.Data
Imports System.Globalization
Imports capadatos.samm_datos

Namespace samcore

    ''' <summary>
    ''' Proyección de visitas periódicas desde las filas de una hoja de cálculo: por cada fila, las
    ''' visitas (cnt_visitaFija) del equipo del contrato para el tempario, desde la fecha inicial cada
    ''' periodo de días, semanas o meses hasta el fin del contrato, y el proveedor que las hace
    ''' (cnt_configContrato).
    ''' </summary>
    Public Class ProyeccionContrato
        Implements IContrato

        ''' <summary>
        ''' Columnas de la hoja: nombre normalizado (el que envía la página a la API) y encabezado original.
        ''' </summary>
        Private Shared ReadOnly m_str_columnas As String(,) = {
            {"NumeroContrato", "Plan"}, {"SerialEquipo", "Oficina"}, {"CodigoInventarioCatalogo", "Rutina"},
            {"FechaInicial", "Fecha inicial"}, {"TipoPeriodo", "Tipo Periodo"}, {"Periodo", "Periodo"},
            {"Dia", "Dia"}, {"Estrategia", "Estrategia"}, {"DiaHabil", "Día Habil"}, {"NitTercero", "Proveedor"}}

        Private Enum enu_tipoPeriodo
            dias
            semanas
            meses
        End Enum

        ''' <summary>
        ''' Proyecta las visitas de cada fila; el registro que muestra la página: por fila "Fila: n",
        ''' salto de línea y su mensaje, las filas separadas por saltos de línea.
        ''' </summary>
        Public Function f_str_proyectarVisitasPeriodicas(ByVal p_dtt_datos As DataTable, ByVal p_int_idUsuario As Integer, ByVal p_str_licencia As String, ByVal p_str_eid As String) As String Implements IContrato.f_str_proyectarVisitasPeriodicas
            Return String.Join(Environment.NewLine, f_lst_proyectar(p_dtt_datos, p_int_idUsuario, p_str_licencia, p_str_eid).Select(Function(r) "Fila: " & r.Key & Environment.NewLine & r.Value))
        End Function

        ''' <summary>
        ''' Proyecta las visitas de cada fila; por fila no vacía ni borrada, su posición en la hoja
        ''' (los encabezados son la fila 1, y una fila borrada conserva su lugar) y lo que pasó con ella.
        ''' </summary>
        Public Function f_lst_proyectar(ByVal p_dtt_datos As DataTable, ByVal p_int_idUsuario As Integer, ByVal p_str_licencia As String, ByVal p_str_eid As String) As List(Of KeyValuePair(Of Integer, String))
            Dim l_lst_log As New List(Of KeyValuePair(Of Integer, String))
            ' Cada columna por su nombre normalizado o por el original.
            Dim l_dtc_columnas(m_str_columnas.GetLength(0) - 1) As DataColumn
            For l_int_c As Integer = 0 To l_dtc_columnas.Length - 1
                l_dtc_columnas(l_int_c) = If(p_dtt_datos.Columns(m_str_columnas(l_int_c, 0)), p_dtt_datos.Columns(m_str_columnas(l_int_c, 1)))
                If l_dtc_columnas(l_int_c) Is Nothing Then
                    l_lst_log.Add(New KeyValuePair(Of Integer, String)(1, "No existe la columna " & m_str_columnas(l_int_c, 1)))
                    Return l_lst_log
                End If
            Next
            For l_int_f As Integer = 0 To p_dtt_datos.Rows.Count - 1
                Dim l_dtr_fila As DataRow = p_dtt_datos.Rows(l_int_f)
                If l_dtr_fila.RowState = DataRowState.Deleted Then Continue For
                Dim l_obj_valores As Object() = l_dtc_columnas.Select(Function(c) l_dtr_fila(c)).ToArray()
                If l_obj_valores.All(Function(v) f_str_texto(v) = "") Then Continue For
                Dim l_str_mensaje As String
                Try
                    l_str_mensaje = f_str_proyectarFila(l_obj_valores, p_int_idUsuario, p_str_licencia, If(p_str_eid, ""))
                Catch ex As Exception
                    l_str_mensaje = ex.Message
                End Try
                l_lst_log.Add(New KeyValuePair(Of Integer, String)(l_int_f + 2, l_str_mensaje))
            Next
            Return l_lst_log
        End Function

        ''' <summary>
        ''' Proyecta una fila (valores en el orden de m_str_columnas); el mensaje de lo creado o el motivo.
        ''' </summary>
        Private Function f_str_proyectarFila(ByVal p_obj_valores As Object(), ByVal p_int_idUsuario As Integer, ByVal p_str_licencia As String, ByVal p_str_eid As String) As String
            Dim l_str_numero As String = f_str_texto(p_obj_valores(0)), l_str_serial As String = f_str_texto(p_obj_valores(1))
            Dim l_str_codigo As String = f_str_texto(p_obj_valores(2)), l_str_nit As String = f_str_texto(p_obj_valores(9))

            '-- valores de la programación
            Dim l_dat_inicial As Date
            If Not f_bol_fecha(p_obj_valores(3), l_dat_inicial) Then Return "Fecha inicial no válida: " & f_str_texto(p_obj_valores(3))
            Dim l_str_tipo As String = f_str_normalizar(p_obj_valores(4))
            Dim l_int_tipo As enu_tipoPeriodo
            If l_str_tipo.StartsWith("d") Then
                l_int_tipo = enu_tipoPeriodo.dias
            ElseIf l_str_tipo.StartsWith("s") Then
                l_int_tipo = enu_tipoPeriodo.semanas
            ElseIf l_str_tipo.StartsWith("m") Then
                l_int_tipo = enu_tipoPeriodo.meses
            Else
                Return "Tipo de periodo no válido (días, semanas o meses): " & f_str_texto(p_obj_valores(4))
            End If
            Dim l_int_periodo As Integer
            If Not f_bol_entero(p_obj_valores(5), l_int_periodo) OrElse l_int_periodo < 1 Then Return "Periodo no válido: " & f_str_texto(p_obj_valores(5))
            ' Estrategia (solo meses): número o nombre de enu_estrategiaVisita.
            Dim l_int_estrategia As Integer = 0
            Dim l_str_estrategia As String = f_str_normalizar(p_obj_valores(7))
            If l_int_tipo = enu_tipoPeriodo.meses AndAlso l_str_estrategia <> "" AndAlso Not f_bol_entero(p_obj_valores(7), l_int_estrategia) Then
                l_int_estrategia = Array.IndexOf([Enum].GetNames(GetType(samm_logica.enu_estrategiaVisita)).Select(Function(n) n.ToLowerInvariant()).ToArray(), l_str_estrategia)
            End If
            If l_int_estrategia < 0 OrElse l_int_estrategia > samm_logica.enu_estrategiaVisita.ultimo Then Return "Estrategia no válida: " & f_str_texto(p_obj_valores(7))
            ' Día (semanas y meses): número del mes (estrategia numeroDia) o día de la semana (1 = domingo ... 7 = sábado, o su nombre).
            Dim l_bol_numeroDia As Boolean = l_int_tipo = enu_tipoPeriodo.meses AndAlso l_int_estrategia = samm_logica.enu_estrategiaVisita.numeroDia
            Dim l_int_dia As Integer = 0
            Dim l_str_dia As String = f_str_normalizar(p_obj_valores(6))
            If l_int_tipo <> enu_tipoPeriodo.dias AndAlso l_str_dia <> "" AndAlso Not f_bol_entero(p_obj_valores(6), l_int_dia) Then
                l_int_dia = Array.IndexOf(CultureInfo.GetCultureInfo("es-CO").DateTimeFormat.DayNames.Select(Function(n) f_str_normalizar(n)).ToArray(), l_str_dia) + 1
                If l_bol_numeroDia OrElse l_int_dia = 0 Then l_int_dia = -1
            End If
            If l_int_dia < 0 OrElse l_int_dia > If(l_bol_numeroDia, 31, 7) Then Return "Día no válido: " & f_str_texto(p_obj_valores(6))
            If l_int_dia = 0 Then l_int_dia = If(l_bol_numeroDia, l_dat_inicial.Day, CInt(l_dat_inicial.DayOfWeek) + 1)
            Dim l_bol_diaHabil As Boolean = {"si", "s", "x", "1", "true", "verdadero"}.Contains(f_str_normalizar(p_obj_valores(8)))

            '-- contrato, equipo del contrato, tempario y proveedor
            Dim l_dtt_contrato As DataTable = tablas.f_dtt_ejecutarcomando("SELECT id, fechaFin_ff FROM cnt_contrato WHERE active = 1 AND numero = @p0 AND (@p1 = '' OR eid = @p1)", l_str_numero, p_str_eid)
            If l_dtt_contrato.Rows.Count = 0 Then Return "No existe el contrato " & l_str_numero
            Dim l_dat_fin As Date = CDate(l_dtt_contrato.Rows(0)("fechaFin_ff")).Date
            Dim l_dtt_equipo As DataTable = tablas.f_dtt_ejecutarcomando("SELECT ce.id FROM cnt_contratoEquipo ce JOIN equ_equipo e ON e.id = ce.id_equipo WHERE ce.active = 1 AND e.active = 1 AND ce.id_contrato = @p0 AND e.equipo_serial = @p1", l_dtt_contrato.Rows(0)("id"), l_str_serial)
            If l_dtt_equipo.Rows.Count = 0 Then Return "No existe el equipo con serial " & l_str_serial & " en el contrato " & l_str_numero
            Dim l_int_idContratoEquipo As Integer = CInt(l_dtt_equipo.Rows(0)("id"))
            Dim l_dtt_tempario As DataTable = tablas.f_dtt_ejecutarcomando("SELECT id, [catalogo.tempario] FROM [cat_catalogo.tempario] WHERE active = 1 AND codigoInventario = @p0 AND (@p1 = '' OR eid = @p1)", l_str_codigo, p_str_eid)
            If l_dtt_tempario.Rows.Count = 0 Then Return "No existe el tempario con código de inventario " & l_str_codigo
            Dim l_int_idTempario As Integer = CInt(l_dtt_tempario.Rows(0)("id"))
            Dim l_dtt_tercero As DataTable = tablas.f_dtt_ejecutarcomando("SELECT id FROM ter_tercero WHERE active = 1 AND nit = @p0 AND (@p1 = '' OR eid = @p1)", l_str_nit, p_str_eid)
            If l_dtt_tercero.Rows.Count = 0 Then Return "No existe el proveedor con NIT " & l_str_nit
            If l_dat_inicial > l_dat_fin Then Return "La fecha inicial " & l_dat_inicial.ToString("dd/MM/yyyy") & " es posterior al fin del contrato (" & l_dat_fin.ToString("dd/MM/yyyy") & ")"

            '-- proveedor del tempario para el equipo del contrato
            Dim l_int_idTercero As Integer = CInt(l_dtt_tercero.Rows(0)("id"))
            Dim l_dtt_config As DataTable = tablas.f_dtt_ejecutarcomando("SELECT id FROM cnt_configContrato WHERE active = 1 AND id_contratoEquipo = @p0 AND [id_catalogo.tempario] = @p1", l_int_idContratoEquipo, l_int_idTempario)
            If l_dtt_config.Rows.Count = 0 Then
                tablas.f_lng_ejecutar("INSERT INTO cnt_configContrato (eid, id_contratoEquipo, [id_catalogo.tempario], id_tercero_proveedor) VALUES (@p0, @p1, @p2, @p3)", p_str_eid, l_int_idContratoEquipo, l_int_idTempario, l_int_idTercero)
            Else
                tablas.f_lng_ejecutar("UPDATE cnt_configContrato SET id_tercero_proveedor = @p1 WHERE id = @p0", l_dtt_config.Rows(0)("id"), l_int_idTercero)
            End If

            '-- visitas (las fechas que ya tienen visita del tempario no se repiten)
            Dim l_lst_fechas As List(Of Date) = f_lst_fechas(l_dat_inicial, l_int_tipo, l_int_periodo, l_int_dia, l_int_estrategia, l_bol_diaHabil, l_dat_fin)
            If l_lst_fechas.Count = 0 Then Return "Ninguna fecha cae antes del fin del contrato (" & l_dat_fin.ToString("dd/MM/yyyy") & ")"
            Dim l_lst_existentes As List(Of Date) = (From r As DataRow In tablas.f_dtt_ejecutarcomando("SELECT fecha_ff FROM cnt_visitaFija WHERE active = 1 AND id_contratoEquipo = @p0 AND [id_catalogo.tempario] = @p1", l_int_idContratoEquipo, l_int_idTempario).Rows Select CDate(r(0)).Date).ToList()
            Dim l_int_creadas As Integer = 0
            For Each l_dat_fecha As Date In l_lst_fechas.Where(Function(f) Not l_lst_existentes.Contains(f))
                Dim l_obj_visita As New cnt_visitaFija(p_int_idUsuario)
                l_obj_visita.a_str_visitaFija = CStr(l_dtt_tempario.Rows(0)("catalogo.tempario"))
                l_obj_visita.a_dat_fecha_ff = l_dat_fecha
                l_obj_visita.a_int_id_contratoEquipo = l_int_idContratoEquipo
                l_obj_visita.a_int_id_catalogo_tempario = l_int_idTempario
                Dim l_str_error As String = l_obj_visita.f_strInsertar(p_str_licencia, p_str_eid, Nothing)
                If l_str_error <> "" Then Return l_str_error
                l_int_creadas += 1
            Next
            Return "Se crearon " & l_int_creadas & " visita(s) del " & l_lst_fechas.First().ToString("dd/MM/yyyy") & " al " & l_lst_fechas.Last().ToString("dd/MM/yyyy") &
                If(l_int_creadas < l_lst_fechas.Count, " (" & (l_lst_fechas.Count - l_int_creadas) & " ya existían)", "")
        End Function

        ''' <summary>
        ''' Fechas de las visitas desde la fecha inicial hasta el fin: cada periodo de días; cada periodo
        ''' de semanas en el día de la semana; cada periodo de meses en el día del mes (estrategia
        ''' numeroDia) o en el primero ... último día de la semana del mes. Con día hábil, un sábado o
        ''' domingo pasa al lunes siguiente.
        ''' </summary>
        Private Shared Function f_lst_fechas(ByVal p_dat_inicial As Date, ByVal p_int_tipo As enu_tipoPeriodo, ByVal p_int_periodo As Integer, ByVal p_int_dia As Integer, ByVal p_int_estrategia As Integer, ByVal p_bol_diaHabil As Boolean, ByVal p_dat_fin As Date) As List(Of Date)
            Dim l_lst_fechas As New List(Of Date)
            Dim l_dat_fecha As Date
            For l_int_n As Integer = 0 To Integer.MaxValue - 1
                Select Case p_int_tipo
                    Case enu_tipoPeriodo.dias
                        l_dat_fecha = p_dat_inicial.AddDays(l_int_n * p_int_periodo)
                    Case enu_tipoPeriodo.semanas
                        l_dat_fecha = samm_logica.Contrato.f_dat_diaSemana(p_dat_inicial, p_int_dia).AddDays(7 * l_int_n * p_int_periodo)
                    Case Else
                        Dim l_dat_mes As Date = New Date(p_dat_inicial.Year, p_dat_inicial.Month, 1).AddMonths(l_int_n * p_int_periodo)
                        If l_dat_mes > p_dat_fin Then Exit For
                        l_dat_fecha = samm_logica.Contrato.f_dat_fechaDelMes(l_dat_mes, p_int_dia, p_int_estrategia)
                        If l_dat_fecha < p_dat_inicial Then Continue For
                End Select
                If p_bol_diaHabil AndAlso l_dat_fecha.DayOfWeek = DayOfWeek.Saturday Then l_dat_fecha = l_dat_fecha.AddDays(2)
                If p_bol_diaHabil AndAlso l_dat_fecha.DayOfWeek = DayOfWeek.Sunday Then l_dat_fecha = l_dat_fecha.AddDays(1)
                If l_dat_fecha > p_dat_fin Then Exit For
                If l_lst_fechas.Count = 0 OrElse l_dat_fecha > l_lst_fechas.Last() Then l_lst_fechas.Add(l_dat_fecha)
            Next
            Return l_lst_fechas
        End Function

        ''' <summary>
        ''' Texto de una celda ("" si está vacía).
        ''' </summary>
        Private Shared Function f_str_texto(ByVal p_obj_valor As Object) As String
            If p_obj_valor Is Nothing OrElse p_obj_valor Is DBNull.Value Then Return ""
            Return CStr(p_obj_valor).Trim()
        End Function

        ''' <summary>
        ''' Texto de una celda en minúsculas y sin tildes.
        ''' </summary>
        Private Shared Function f_str_normalizar(ByVal p_obj_valor As Object) As String
            Return String.Concat(f_str_texto(p_obj_valor).Normalize(Text.NormalizationForm.FormD).Where(Function(c) CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark)).ToLowerInvariant()
        End Function

        ''' <summary>
        ''' Número entero de una celda (número o texto con un número entero).
        ''' </summary>
        Private Shared Function f_bol_entero(ByVal p_obj_valor As Object, ByRef p_int_valor As Integer) As Boolean
            Dim l_dbl_valor As Double
            If Not Double.TryParse(f_str_texto(p_obj_valor), NumberStyles.Number, CultureInfo.CurrentCulture, l_dbl_valor) OrElse l_dbl_valor <> Math.Floor(l_dbl_valor) Then Return False
            p_int_valor = CInt(l_dbl_valor)
            Return True
        End Function

        ''' <summary>
        ''' Fecha de una celda: fecha, número de serie de la hoja o texto dd/MM/yyyy (o ISO).
        ''' </summary>
        Private Shared Function f_bol_fecha(ByVal p_obj_valor As Object, ByRef p_dat_valor As Date) As Boolean
            If TypeOf p_obj_valor Is Date Then
                p_dat_valor = CDate(p_obj_valor).Date
                Return True
            End If
            If TypeOf p_obj_valor Is Double Then
                p_dat_valor = Date.FromOADate(CDbl(p_obj_valor)).Date
                Return True
            End If
            Dim l_str_texto As String = f_str_texto(p_obj_valor)
            If Date.TryParseExact(l_str_texto, {"dd/MM/yyyy", "d/M/yyyy", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, p_dat_valor) Then
                p_dat_valor = p_dat_valor.Date
                Return True
            End If
            Return False
        End Function

    End Class

End Namespace
