Imports System.Configuration
Imports System.Data
Imports MySqlConnector

Namespace capadatos.samm_datos

    ''' <summary>
    ''' Punto único de ejecución del SQL de la aplicación: cada sentencia pasa por el adaptador del
    ''' dialecto y se ejecuta con sus valores como parámetros.
    ''' </summary>
    Public Class tablas

        Private Shared m_str_conexion As String

        ''' <summary>
        ''' Cadena de conexión; por defecto la cadena "samm" del archivo de configuración.
        ''' </summary>
        Public Shared Property a_str_conexion As String
            Get
                If String.IsNullOrEmpty(m_str_conexion) Then
                    Dim l_obj_cadena As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("samm")
                    If l_obj_cadena IsNot Nothing Then m_str_conexion = l_obj_cadena.ConnectionString
                End If
                Return m_str_conexion
            End Get
            Set(ByVal value As String)
                m_str_conexion = value
            End Set
        End Property

        ''' <summary>
        ''' Abre una conexión en el modo de SQL Server de MariaDB.
        ''' </summary>
        Private Shared Function f_obj_abrir() As MySqlConnection
            Dim l_obj_conexion As New MySqlConnection(a_str_conexion)
            l_obj_conexion.Open()
            Using l_obj_modo As New MySqlCommand("SET sql_mode='MSSQL'", l_obj_conexion)
                l_obj_modo.ExecuteNonQuery()
            End Using
            Return l_obj_conexion
        End Function

        ''' <summary>
        ''' Prepara el comando: SQL adaptado y parámetros @p0, @p1... con los valores dados.
        ''' </summary>
        Private Shared Function f_obj_comando(ByVal p_obj_conexion As MySqlConnection, ByVal p_str_sql As String, ByVal p_obj_valores As Object()) As MySqlCommand
            Dim l_obj_comando As New MySqlCommand(f_str_adaptar(p_str_sql), p_obj_conexion)
            For l_int_i As Integer = 0 To p_obj_valores.Length - 1
                l_obj_comando.Parameters.AddWithValue("@p" & l_int_i, If(p_obj_valores(l_int_i), DBNull.Value))
            Next
            Return l_obj_comando
        End Function

        ''' <summary>
        ''' Ejecuta una consulta y devuelve sus filas.
        ''' </summary>
        Public Shared Function f_dtt_ejecutarcomando(ByVal p_str_sql As String, ByVal ParamArray p_obj_valores As Object()) As DataTable
            Dim l_dtt_resultado As New DataTable()
            Using l_obj_conexion As MySqlConnection = f_obj_abrir(), l_obj_comando As MySqlCommand = f_obj_comando(l_obj_conexion, p_str_sql, p_obj_valores)
                Using l_obj_lector As MySqlDataReader = l_obj_comando.ExecuteReader()
                    l_dtt_resultado.Load(l_obj_lector)
                    ' Las restricciones de la base no pasan a la tabla: el código escribe en sus filas.
                    For Each l_dtc_columna As DataColumn In l_dtt_resultado.Columns
                        l_dtc_columna.AllowDBNull = True
                        l_dtc_columna.ReadOnly = False
                        l_dtc_columna.MaxLength = -1
                    Next
                End Using
            End Using
            Return l_dtt_resultado
        End Function

        ''' <summary>
        ''' Ejecuta una sentencia y devuelve el id que generó (0 si no insertó).
        ''' </summary>
        Public Shared Function f_lng_ejecutar(ByVal p_str_sql As String, ByVal ParamArray p_obj_valores As Object()) As Long
            Using l_obj_conexion As MySqlConnection = f_obj_abrir(), l_obj_comando As MySqlCommand = f_obj_comando(l_obj_conexion, p_str_sql, p_obj_valores)
                l_obj_comando.ExecuteNonQuery()
                Return l_obj_comando.LastInsertedId
            End Using
        End Function

    End Class

End Namespace
