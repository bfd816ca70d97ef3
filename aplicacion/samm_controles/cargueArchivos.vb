Imports System.Data
Imports System.IO
Imports System.Web
Imports ExcelDataReader

Namespace samm_controles

    ''' <summary>
    ''' Componente que sube un archivo de hoja de cálculo y lee una de sus hojas.
    ''' </summary>
    Public Class cargueArchivos
        Inherits Componente

        ''' <summary>Ruta del archivo subido.</summary>
        Protected m_str_nombreArchivo As String = ""
        ''' <summary>Tabla destino del cargue (nombra el archivo de registro).</summary>
        Protected m_str_tabla As String = ""
        ''' <summary>Filas de la hoja leída (Nothing si no se pudo leer).</summary>
        Protected m_dtt_archivo As tablaHoja

        ''' <summary>
        ''' Guarda el archivo enviado en la ruta dada (física, o virtual si empieza por ~); "" o el motivo.
        ''' p_str_extensiones: extensiones aceptadas separadas por coma ("*" = todas).
        ''' </summary>
        Protected Function f_str_subirArchivo(ByVal p_str_ruta As String, ByVal p_obj_archivo As HttpPostedFile, ByVal p_str_extensiones As String) As String
            If p_obj_archivo Is Nothing OrElse p_obj_archivo.ContentLength = 0 Then Return "No se envió ningún archivo"
            Dim l_str_extension As String = Path.GetExtension(p_obj_archivo.FileName).ToLower()
            If p_str_extensiones <> "*" AndAlso Not p_str_extensiones.ToLower().Split(","c).Contains(l_str_extension) Then
                Return "El archivo debe ser " & p_str_extensiones
            End If
            Try
                Dim l_str_ruta As String = f_str_rutaFisica(p_str_ruta)
                Directory.CreateDirectory(Path.GetDirectoryName(l_str_ruta))
                p_obj_archivo.SaveAs(l_str_ruta)
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Lee en m_dtt_archivo la hoja dada del archivo subido (.xls o .xlsx, la primera fila son los
        ''' encabezados); "" o el motivo (m_dtt_archivo queda en Nothing).
        ''' </summary>
        Protected Function f_str_cargarHoja(ByVal p_str_extensiones As String, ByVal p_str_hoja As String) As String
            m_dtt_archivo = Nothing
            Dim l_str_ruta As String = f_str_rutaFisica(m_str_nombreArchivo)
            If Not File.Exists(l_str_ruta) Then Return "No hay un archivo cargado"
            Try
                ' El formato (.xls o .xlsx) se reconoce por el contenido, no por el nombre.
                Using l_obj_flujo As FileStream = File.Open(l_str_ruta, FileMode.Open, FileAccess.Read, FileShare.ReadWrite),
                      l_obj_lector As IExcelDataReader = ExcelReaderFactory.CreateReader(l_obj_flujo)
                    Do
                        If String.Equals(l_obj_lector.Name.Trim(), (p_str_hoja & "").Trim(), StringComparison.OrdinalIgnoreCase) Then
                            m_dtt_archivo = f_dtt_leerHoja(l_obj_lector)
                            Return ""
                        End If
                    Loop While l_obj_lector.NextResult()
                End Using
                Return "No existe la hoja " & p_str_hoja
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Filas de la hoja actual del lector; la primera fila da los nombres de las columnas.
        ''' </summary>
        Private Shared Function f_dtt_leerHoja(ByVal p_obj_lector As IExcelDataReader) As tablaHoja
            Dim l_dtt_hoja As New tablaHoja()
            If Not p_obj_lector.Read() Then Return l_dtt_hoja
            For l_int_i As Integer = 0 To p_obj_lector.FieldCount - 1
                Dim l_str_nombre As String = (p_obj_lector.GetValue(l_int_i) & "").ToString().Trim()
                If l_str_nombre = "" OrElse l_dtt_hoja.Columns.Contains(l_str_nombre) Then l_str_nombre = "Columna" & (l_int_i + 1)
                CType(l_dtt_hoja, DataTable).Columns.Add(l_str_nombre, GetType(Object))
            Next
            While p_obj_lector.Read()
                Dim l_obj_valores(p_obj_lector.FieldCount - 1) As Object
                p_obj_lector.GetValues(l_obj_valores)
                l_dtt_hoja.Rows.Add(l_obj_valores.Take(l_dtt_hoja.Columns.Count).Select(Function(v) If(v, DBNull.Value)).ToArray())
            End While
            l_dtt_hoja.AcceptChanges()
            Return l_dtt_hoja
        End Function

        ''' <summary>
        ''' Escribe el texto en el archivo dado; "" o el motivo.
        ''' </summary>
        Protected Function f_str_guardarArchivoPlano(ByVal p_str_ruta As String, ByVal p_str_texto As String) As String
            Try
                Dim l_str_ruta As String = f_str_rutaFisica(p_str_ruta)
                Directory.CreateDirectory(Path.GetDirectoryName(l_str_ruta))
                File.WriteAllText(l_str_ruta, p_str_texto, Text.Encoding.UTF8)
                Return ""
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Quita de m_dtt_archivo las filas sin ningún valor: quedan borradas (DataRowState.Deleted)
        ''' hasta que se acepten los cambios, y así cada fila conserva su índice, que da su posición
        ''' en la hoja.
        ''' </summary>
        Protected Sub s_removerFilasVacias()
            If m_dtt_archivo Is Nothing Then Return
            For Each l_dtr_fila As DataRow In m_dtt_archivo.Select()
                If l_dtr_fila.ItemArray.All(Function(v) (v & "").ToString().Trim() = "") Then l_dtr_fila.Delete()
            Next
        End Sub

        ''' <summary>
        ''' Ruta física de una ruta dada como física o como virtual (~/...).
        ''' </summary>
        Private Function f_str_rutaFisica(ByVal p_str_ruta As String) As String
            Return If(p_str_ruta.StartsWith("~"), Server.MapPath(p_str_ruta), p_str_ruta)
        End Function

        ''' <summary>
        ''' Hoja leída: una tabla cuyas columnas, pedidas por un nombre que no existe, fallan diciendo
        ''' cuál falta (en lugar de devolver Nothing).
        ''' </summary>
        Public Class tablaHoja
            Inherits DataTable

            ''' <summary>
            ''' Columnas de la hoja.
            ''' </summary>
            Public Shadows ReadOnly Property Columns As columnasHoja
                Get
                    Return New columnasHoja(MyBase.Columns)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Columnas de una hoja leída.
        ''' </summary>
        Public Class columnasHoja

            Private ReadOnly m_obj_columnas As DataColumnCollection

            ''' <summary>
            ''' Columnas de la tabla dada.
            ''' </summary>
            Public Sub New(ByVal p_obj_columnas As DataColumnCollection)
                m_obj_columnas = p_obj_columnas
            End Sub

            ''' <summary>
            ''' Columna con ese nombre; si no existe, falla con "No existe la columna &lt;nombre&gt;".
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal p_str_nombre As String) As DataColumn
                Get
                    If Not m_obj_columnas.Contains(p_str_nombre) Then Throw New ArgumentException("No existe la columna " & p_str_nombre)
                    Return m_obj_columnas(p_str_nombre)
                End Get
            End Property

            ''' <summary>
            ''' Cantidad de columnas.
            ''' </summary>
            Public ReadOnly Property Count As Integer
                Get
                    Return m_obj_columnas.Count
                End Get
            End Property

            ''' <summary>
            ''' Indica si existe la columna.
            ''' </summary>
            Public Function Contains(ByVal p_str_nombre As String) As Boolean
                Return m_obj_columnas.Contains(p_str_nombre)
            End Function

        End Class

    End Class

End Namespace
