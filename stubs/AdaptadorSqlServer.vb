' Sustituto (stand-in) del adaptador de dialecto SQL Server: reescribe a sintaxis MariaDB la sintaxis
' SQL Server que usa el SQL dado de la aplicación, y nada más. MariaDB ejecuta cada conexión con
' SET sql_mode='MSSQL', que ya acepta identificadores entre corchetes y || como concatenación de
' cadenas; las comillas dobles nombran identificadores.
Option Strict Off

Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions

Namespace capadatos
    ''' <summary>Adaptador del dialecto SQL Server al de MariaDB (modo MSSQL) para el SQL de la aplicación.</summary>
    Public Module AdaptadorSqlServer

        ''' <summary>Reescribe TOP n (también en subconsultas) como LIMIT n al final de su SELECT,
        ''' ISNULL(a,b) como IFNULL(a,b), + junto a un literal de cadena como ||,
        ''' CONVERT(smalldatetime, s, 103) como STR_TO_DATE(s, '%d/%m/%Y'), CONVERT(VARCHAR(n), x, estilo)
        ''' como CAST(x AS CHAR(n)), CAST(x AS smalldatetime) como CAST(x AS DATETIME) (0 es 1900-01-01),
        ''' quita el prefijo dbo. de las funciones y separa un dígito pegado a and/or. Los literales de
        ''' cadena, los identificadores delimitados y los comentarios no se tocan; el resto pasa igual.</summary>
        Public Function f_str_adaptar(ByVal p_str_sql As String) As String
            If String.IsNullOrEmpty(p_str_sql) Then Return p_str_sql
            Dim l_lst_piezas As List(Of String) = f_lst_piezas(p_str_sql)
            Return f_str_reescribir(l_lst_piezas, 0, l_lst_piezas.Count)
        End Function

        ' Parte el SQL en piezas: literales '...', identificadores [...] y "...", comentarios, espacios,
        ' palabras, números y signos sueltos.
        Private Function f_lst_piezas(ByVal p_str_sql As String) As List(Of String)
            Dim l_lst As New List(Of String)
            Dim l_int_n As Integer = p_str_sql.Length, l_int_i As Integer = 0
            Dim l_fun_palabra As Func(Of Char, Boolean) = Function(c) Char.IsLetterOrDigit(c) OrElse "_@#$".IndexOf(c) >= 0
            While l_int_i < l_int_n
                Dim l_chr As Char = p_str_sql(l_int_i), l_int_fin As Integer = l_int_i + 1
                Dim l_str_dos As String = If(l_int_i + 1 < l_int_n, p_str_sql.Substring(l_int_i, 2), "")
                If l_chr = "'"c OrElse l_chr = """"c OrElse l_chr = "["c Then
                    Dim l_chr_cierre As Char = If(l_chr = "["c, "]"c, l_chr)
                    Do ' el cierre doblado ('' o ]]) es un carácter escapado
                        l_int_fin = p_str_sql.IndexOf(l_chr_cierre, l_int_fin)
                        If l_int_fin < 0 Then l_int_fin = l_int_n : Exit Do
                        l_int_fin += 1
                        If l_int_fin < l_int_n AndAlso p_str_sql(l_int_fin) = l_chr_cierre Then l_int_fin += 1 Else Exit Do
                    Loop
                ElseIf l_str_dos = "--" Then
                    l_int_fin = p_str_sql.IndexOf(vbLf, l_int_i) : If l_int_fin < 0 Then l_int_fin = l_int_n
                ElseIf l_str_dos = "/*" Then
                    l_int_fin = p_str_sql.IndexOf("*/", l_int_i + 2) : l_int_fin = If(l_int_fin < 0, l_int_n, l_int_fin + 2)
                ElseIf Char.IsWhiteSpace(l_chr) Then
                    While l_int_fin < l_int_n AndAlso Char.IsWhiteSpace(p_str_sql(l_int_fin)) : l_int_fin += 1 : End While
                ElseIf Char.IsDigit(l_chr) Then
                    While l_int_fin < l_int_n AndAlso (Char.IsDigit(p_str_sql(l_int_fin)) OrElse p_str_sql(l_int_fin) = "."c) : l_int_fin += 1 : End While
                ElseIf l_fun_palabra(l_chr) Then
                    While l_int_fin < l_int_n AndAlso l_fun_palabra(p_str_sql(l_int_fin)) : l_int_fin += 1 : End While
                End If
                l_lst.Add(p_str_sql.Substring(l_int_i, l_int_fin - l_int_i))
                l_int_i = l_int_fin
            End While
            Return l_lst
        End Function

        ' Reescribe las piezas [p_int_desde, p_int_hasta).
        Private Function f_str_reescribir(ByVal p_lst As List(Of String), ByVal p_int_desde As Integer, ByVal p_int_hasta As Integer) As String
            Dim l_sb As New StringBuilder
            Dim l_int_i As Integer = p_int_desde
            While l_int_i < p_int_hasta
                Dim l_str As String = p_lst(l_int_i), l_str_min As String = l_str.ToLowerInvariant()
                Dim l_int_sig As Integer = f_int_vecino(p_lst, l_int_i)
                Dim l_str_ant As String = f_str_en(p_lst, f_int_vecino(p_lst, l_int_i, -1))
                Dim l_str_nuevo As String = Nothing, l_int_salto As Integer = l_int_i + 1
                If Char.IsDigit(l_str(0)) AndAlso (f_str_en(p_lst, l_int_i + 1) = "and" OrElse f_str_en(p_lst, l_int_i + 1) = "or") Then
                    l_str_nuevo = l_str & " "
                ElseIf l_str = "+" AndAlso (l_str_ant.StartsWith("'") OrElse f_str_en(p_lst, l_int_sig).StartsWith("'")) Then
                    l_str_nuevo = "||"
                ElseIf l_str_min = "dbo" AndAlso l_str_ant <> "." AndAlso f_str_en(p_lst, l_int_i + 1) = "." AndAlso
                        f_str_en(p_lst, f_int_vecino(p_lst, l_int_i + 2)) = "(" Then
                    l_str_nuevo = "" : l_int_salto = l_int_i + 2
                ElseIf l_str_min = "select" Then
                    Dim l_int_top As Integer = l_int_sig
                    If f_str_en(p_lst, l_int_top) = "distinct" Then l_int_top = f_int_vecino(p_lst, l_int_top)
                    Dim l_int_n As Integer = f_int_vecino(p_lst, l_int_top)
                    If f_str_en(p_lst, l_int_top) = "top" AndAlso Regex.IsMatch(f_str_en(p_lst, l_int_n), "^\d+$") Then
                        Dim l_int_fin As Integer = f_int_finSelect(p_lst, l_int_n + 1, p_int_hasta)
                        Dim l_int_resto As Integer = l_int_n + 1
                        If l_int_resto < l_int_fin AndAlso p_lst(l_int_resto).Trim() = "" Then l_int_resto += 1
                        Dim l_str_cuerpo As String = f_str_reescribir(p_lst, l_int_resto, l_int_fin)
                        Dim l_str_recortado As String = l_str_cuerpo.TrimEnd()
                        l_str_nuevo = f_str_texto(p_lst, l_int_i, l_int_top) & l_str_recortado & " LIMIT " & p_lst(l_int_n) &
                            l_str_cuerpo.Substring(l_str_recortado.Length)
                        l_int_salto = l_int_fin
                    End If
                ElseIf (l_str_min = "isnull" OrElse l_str_min = "convert" OrElse l_str_min = "cast") AndAlso l_str_ant <> "." AndAlso
                        f_str_en(p_lst, l_int_sig) = "(" Then
                    Dim l_int_cierre As Integer = f_int_cierre(p_lst, l_int_sig)
                    If l_int_cierre > 0 AndAlso l_int_cierre < p_int_hasta Then
                        l_str_nuevo = f_str_funcion(p_lst, l_str_min, l_int_sig, l_int_cierre)
                        If l_str_nuevo IsNot Nothing Then l_int_salto = l_int_cierre + 1
                    End If
                End If
                l_sb.Append(If(l_str_nuevo, l_str))
                l_int_i = l_int_salto
            End While
            Return l_sb.ToString()
        End Function

        ' ISNULL, CONVERT o CAST con paréntesis en p_int_abre y p_int_cierra; Nothing si no es una forma a reescribir.
        Private Function f_str_funcion(ByVal p_lst As List(Of String), ByVal p_str_nombre As String, ByVal p_int_abre As Integer, ByVal p_int_cierra As Integer) As String
            Dim l_lst_args As New List(Of Integer()), l_int_nivel As Integer = 0, l_int_desde As Integer = p_int_abre + 1, l_int_as As Integer = -1
            For l_int_i As Integer = p_int_abre + 1 To p_int_cierra - 1
                Dim l_str As String = p_lst(l_int_i).ToLowerInvariant()
                If l_str = "(" Then l_int_nivel += 1
                If l_str = ")" Then l_int_nivel -= 1
                If l_int_nivel = 0 AndAlso l_str = "," Then l_lst_args.Add({l_int_desde, l_int_i}) : l_int_desde = l_int_i + 1
                If l_int_nivel = 0 AndAlso l_str = "as" Then l_int_as = l_int_i
            Next
            l_lst_args.Add({l_int_desde, p_int_cierra})
            Dim l_fun_arg As Func(Of Integer, String) = Function(n) f_str_reescribir(p_lst, l_lst_args(n)(0), l_lst_args(n)(1))
            Dim l_fun_tipo As Func(Of Integer, String) = Function(n) f_str_texto(p_lst, l_lst_args(n)(0), l_lst_args(n)(1)).Trim().ToLowerInvariant()
            Select Case p_str_nombre
                Case "isnull"
                    If l_lst_args.Count = 2 Then Return "IFNULL(" & l_fun_arg(0) & "," & l_fun_arg(1) & ")"
                Case "convert"
                    If l_lst_args.Count = 3 AndAlso l_fun_tipo(0) = "smalldatetime" AndAlso l_fun_tipo(2) = "103" Then
                        Return "STR_TO_DATE(" & l_fun_arg(1).Trim() & ", '%d/%m/%Y')"
                    End If
                    Dim l_mat As Match = Regex.Match(l_fun_tipo(0), "^varchar\s*\(\s*(\d+)\s*\)$")
                    If l_lst_args.Count >= 2 AndAlso l_lst_args.Count <= 3 AndAlso l_mat.Success Then
                        Return "CAST(" & l_fun_arg(1).Trim() & " AS CHAR(" & l_mat.Groups(1).Value & "))"
                    End If
                Case "cast"
                    If l_int_as > 0 AndAlso f_str_texto(p_lst, l_int_as + 1, p_int_cierra).Trim().ToLowerInvariant() = "smalldatetime" Then
                        Dim l_str_expr As String = f_str_reescribir(p_lst, p_int_abre + 1, l_int_as).Trim()
                        Return "CAST(" & If(l_str_expr = "0", "'1900-01-01'", l_str_expr) & " AS DATETIME)"
                    End If
            End Select
            Return Nothing
        End Function

        ' Fin del SELECT que empieza antes de p_int_desde: el primer ")" o ";" sin pareja, o p_int_hasta.
        Private Function f_int_finSelect(ByVal p_lst As List(Of String), ByVal p_int_desde As Integer, ByVal p_int_hasta As Integer) As Integer
            Dim l_int_nivel As Integer = 0
            For l_int_i As Integer = p_int_desde To p_int_hasta - 1
                If p_lst(l_int_i) = "(" Then l_int_nivel += 1
                If (p_lst(l_int_i) = ")" OrElse p_lst(l_int_i) = ";") AndAlso l_int_nivel = 0 Then Return l_int_i
                If p_lst(l_int_i) = ")" Then l_int_nivel -= 1
            Next
            Return p_int_hasta
        End Function

        ' Índice del ")" que cierra el "(" de p_int_abre, o -1.
        Private Function f_int_cierre(ByVal p_lst As List(Of String), ByVal p_int_abre As Integer) As Integer
            Dim l_int_nivel As Integer = 0
            For l_int_i As Integer = p_int_abre To p_lst.Count - 1
                If p_lst(l_int_i) = "(" Then l_int_nivel += 1
                If p_lst(l_int_i) = ")" Then l_int_nivel -= 1 : If l_int_nivel = 0 Then Return l_int_i
            Next
            Return -1
        End Function

        Private Function f_bol_blanco(ByVal p_str As String) As Boolean
            Return p_str.Trim() = "" OrElse p_str.StartsWith("--") OrElse p_str.StartsWith("/*")
        End Function

        ' Índice de la pieza no blanca siguiente (p_int_paso = 1) o anterior (-1); fuera del rango si no hay.
        Private Function f_int_vecino(ByVal p_lst As List(Of String), ByVal p_int_i As Integer, Optional ByVal p_int_paso As Integer = 1) As Integer
            Do : p_int_i += p_int_paso : Loop While p_int_i >= 0 AndAlso p_int_i < p_lst.Count AndAlso f_bol_blanco(p_lst(p_int_i))
            Return p_int_i
        End Function

        ' Pieza p_int_i en minúsculas, o "" fuera del rango.
        Private Function f_str_en(ByVal p_lst As List(Of String), ByVal p_int_i As Integer) As String
            Return If(p_int_i >= 0 AndAlso p_int_i < p_lst.Count, p_lst(p_int_i).ToLowerInvariant(), "")
        End Function

        Private Function f_str_texto(ByVal p_lst As List(Of String), ByVal p_int_desde As Integer, ByVal p_int_hasta As Integer) As String
            Return String.Concat(p_lst.GetRange(p_int_desde, p_int_hasta - p_int_desde))
        End Function
    End Module
End Namespace
