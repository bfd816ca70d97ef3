Imports System.Data
Imports System.Reflection

Namespace capadatos.samm_datos

    ''' <summary>
    ''' Base de las clases de tabla: las propiedades a_&lt;tipo&gt;_&lt;columna&gt; se leen de la vista
    ''' view_&lt;tabla&gt; y se escriben en la tabla (un punto de la columna es un guion bajo en la propiedad).
    ''' </summary>
    Public MustInherit Class entidad

        Private Shared ReadOnly m_obj_columnas As New Collections.Concurrent.ConcurrentDictionary(Of String, DataTable)
        Private ReadOnly m_str_tabla As String

        ''' <summary>
        ''' Usuario que trabaja con el registro (-1 = solo lectura).
        ''' </summary>
        Protected ReadOnly m_int_idUsuario As Integer

        ''' <summary>
        ''' Empresa del registro cargado.
        ''' </summary>
        Protected m_str_eid As String = ""

        ''' <summary>
        ''' Id del registro (0 mientras no exista).
        ''' </summary>
        Public Property a_int_id As Integer

        ''' <summary>
        ''' Registro activo (False = eliminado).
        ''' </summary>
        Public Property a_bol_active As Boolean = True

        ''' <summary>
        ''' Registro nuevo y vacío de la tabla dada.
        ''' </summary>
        Protected Sub New(ByVal p_str_tabla As String, ByVal p_int_idUsuario As Integer)
            m_str_tabla = p_str_tabla
            m_int_idUsuario = p_int_idUsuario
            For Each l_obj_propiedad As PropertyInfo In f_lst_propiedades()
                If l_obj_propiedad.PropertyType Is GetType(Date) Then l_obj_propiedad.SetValue(Me, #1/1/1900#, Nothing)
                If l_obj_propiedad.PropertyType Is GetType(String) Then l_obj_propiedad.SetValue(Me, "", Nothing)
            Next
        End Sub

        ''' <summary>
        ''' Carga el registro con ese id desde la vista; un id que no existe deja los valores por defecto.
        ''' </summary>
        Protected Sub New(ByVal p_str_tabla As String, ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            Me.New(p_str_tabla, p_int_idUsuario)
            Dim l_dtt_registro As DataTable = tablas.f_dtt_ejecutarcomando("SELECT * FROM " & f_str_vista(p_str_tabla) & " WHERE id = @p0", p_int_id)
            If l_dtt_registro.Rows.Count = 0 Then Return
            m_str_eid = CStr(l_dtt_registro.Rows(0)("eid"))
            For Each l_obj_propiedad As PropertyInfo In f_lst_propiedades()
                For Each l_dtc_columna As DataColumn In l_dtt_registro.Columns
                    If String.Equals(l_dtc_columna.ColumnName.Replace(".", "_"), f_str_columna(l_obj_propiedad), StringComparison.OrdinalIgnoreCase) Then
                        Dim l_obj_valor As Object = l_dtt_registro.Rows(0)(l_dtc_columna)
                        If l_obj_valor IsNot DBNull.Value Then l_obj_propiedad.SetValue(Me, Convert.ChangeType(l_obj_valor, l_obj_propiedad.PropertyType, Globalization.CultureInfo.InvariantCulture), Nothing)
                        Exit For
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Nombre de la vista de una tabla.
        ''' </summary>
        Protected Shared Function f_str_vista(ByVal p_str_tabla As String) As String
            Return "view_" & p_str_tabla.Replace(".", "_")
        End Function

        ''' <summary>
        ''' Lista de la vista de la tabla: SELECT &lt;campos&gt; FROM vista WHERE &lt;empresa&gt; AND (&lt;filtro&gt;) ORDER BY &lt;orden&gt;.
        ''' </summary>
        Protected Shared Function f_dtt_listar(ByVal p_str_tabla As String, ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Dim l_str_sql As String = "SELECT " & If(String.IsNullOrEmpty(p_str_campos), "*", p_str_campos) & " FROM " & f_str_vista(p_str_tabla)
            Dim l_str_condicion As String = ""
            If Not String.IsNullOrEmpty(p_str_eid) Then l_str_condicion = "eid = @p0"
            If Not String.IsNullOrEmpty(p_str_filtro) Then l_str_condicion &= If(l_str_condicion = "", "", " AND ") & "(" & p_str_filtro & ")"
            If l_str_condicion <> "" Then l_str_sql &= " WHERE " & l_str_condicion
            If Not String.IsNullOrEmpty(p_str_orden) Then l_str_sql &= " ORDER BY " & p_str_orden
            Return tablas.f_dtt_ejecutarcomando(l_str_sql, p_str_eid)
        End Function

        ''' <summary>
        ''' Inserta el registro con la empresa dada y deja su id en a_int_id; "" o el mensaje del error.
        ''' </summary>
        Public Function f_strInsertar(ByVal p_str_licencia As String, ByVal p_str_eid As String, Optional ByVal p_obj_transaccion As Object = Nothing) As String
            Try
                Dim l_lst_valores As New List(Of Object) From {If(p_str_eid, "")}
                Dim l_str_columnas As String = "[eid]", l_str_valores As String = "@p0"
                For Each l_par_campo As KeyValuePair(Of String, Object) In f_lst_campos()
                    l_str_columnas &= ", [" & l_par_campo.Key & "]"
                    l_str_valores &= ", @p" & l_lst_valores.Count
                    l_lst_valores.Add(l_par_campo.Value)
                Next
                a_int_id = CInt(tablas.f_lng_ejecutar("INSERT INTO [" & m_str_tabla & "] (" & l_str_columnas & ") VALUES (" & l_str_valores & ")", l_lst_valores.ToArray()))
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Guarda los valores del registro; "" o el mensaje del error.
        ''' </summary>
        Public Function f_strActualizar(Optional ByVal p_obj_transaccion As Object = Nothing) As String
            Try
                Dim l_lst_valores As New List(Of Object) From {a_int_id}
                Dim l_str_asignaciones As String = ""
                For Each l_par_campo As KeyValuePair(Of String, Object) In f_lst_campos()
                    l_str_asignaciones &= If(l_str_asignaciones = "", "", ", ") & "[" & l_par_campo.Key & "] = @p" & l_lst_valores.Count
                    l_lst_valores.Add(l_par_campo.Value)
                Next
                tablas.f_lng_ejecutar("UPDATE [" & m_str_tabla & "] SET " & l_str_asignaciones & " WHERE id = @p0", l_lst_valores.ToArray())
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Guarda el estado activo del registro (a_bol_active); "" o el mensaje del error.
        ''' </summary>
        Public Function f_strActivar(Optional ByVal p_obj_transaccion As Object = Nothing) As String
            Try
                tablas.f_lng_ejecutar("UPDATE [" & m_str_tabla & "] SET active = @p1 WHERE id = @p0", a_int_id, a_bol_active)
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Propiedades a_&lt;tipo&gt;_&lt;columna&gt; de la clase.
        ''' </summary>
        Private Function f_lst_propiedades() As IEnumerable(Of PropertyInfo)
            Return Me.GetType().GetProperties().Where(Function(p) p.Name.StartsWith("a_") AndAlso p.CanWrite AndAlso p.Name.IndexOf("_"c, 2) > 0)
        End Function

        ''' <summary>
        ''' Columna de una propiedad, con los puntos como guion bajo: a_int_id_catalogo_tempario → id_catalogo_tempario.
        ''' </summary>
        Private Shared Function f_str_columna(ByVal p_obj_propiedad As PropertyInfo) As String
            Return p_obj_propiedad.Name.Substring(p_obj_propiedad.Name.IndexOf("_"c, 2) + 1)
        End Function

        ''' <summary>
        ''' Columnas de la tabla (sin id ni eid) con el valor de su propiedad; una fecha sin valor
        ''' (1900-01-01) se escribe NULL en las columnas que lo admiten.
        ''' </summary>
        Private Function f_lst_campos() As List(Of KeyValuePair(Of String, Object))
            Dim l_dtt_columnas As DataTable = m_obj_columnas.GetOrAdd(m_str_tabla, Function(t) tablas.f_dtt_ejecutarcomando("SELECT column_name AS columna, is_nullable = 'YES' AS nulo FROM information_schema.columns WHERE table_schema = DATABASE() AND table_name = @p0", t.ToLower()))
            Dim l_lst_campos As New List(Of KeyValuePair(Of String, Object))
            For Each l_obj_propiedad As PropertyInfo In f_lst_propiedades()
                Dim l_dtr_columna As DataRow = l_dtt_columnas.Rows.Cast(Of DataRow).FirstOrDefault(Function(c) String.Equals(CStr(c("columna")).Replace(".", "_"), f_str_columna(l_obj_propiedad), StringComparison.OrdinalIgnoreCase))
                If l_dtr_columna IsNot Nothing AndAlso Not {"id", "eid"}.Contains(CStr(l_dtr_columna("columna")).ToLower()) Then
                    Dim l_obj_valor As Object = l_obj_propiedad.GetValue(Me, Nothing)
                    If CBool(l_dtr_columna("nulo")) AndAlso Equals(l_obj_valor, #1/1/1900#) Then l_obj_valor = DBNull.Value
                    l_lst_campos.Add(New KeyValuePair(Of String, Object)(CStr(l_dtr_columna("columna")), l_obj_valor))
                End If
            Next
            Return l_lst_campos
        End Function

    End Class

End Namespace
