' Binds the grd_programacion grid to an XML payload carried in the second pipe-separated segment
' of the parameter, leaving out rows whose motivo is 'ok'.
Imports samcore
Imports samm_logica.Miscelanea
Imports System.Web.UI.WebControls
Imports samm_controles
Imports samm_logica.Equipo
Imports samm_web.web

Partial Class controles_cnt_pop_detalleProgramacion
    Inherits Componente

    Public Overrides Sub s_establecerParametro(ByVal p_str_datos As String)
        MyBase.s_establecerParametro(p_str_datos)
        ' Nothing is bound unless the parameter has a pipe. In "x|<xml>" only the XML part is
        ' read, and any segment after the second is ignored.
        If p_str_datos.Contains("|") Then
            s_enlazarGrilla(p_str_datos.Split("|"c)(1))
        End If
    End Sub

    Private Sub s_enlazarGrilla(ByVal p_str_datos As String)
        Dim dts_datos As DataSet = ConvertXMLToDataSet(p_str_datos)
        If dts_datos.Tables.Count > 0 Then
            ' ToTable copies only the rows that pass this filter, so the grid never receives the
            ' 'ok' rows.
            dts_datos.Tables(0).DefaultView.RowFilter = "motivo <> 'ok'"
            For Each dcf As DataControlField In grd_programacion.Columns
                With dcf
                    ' A header written as "a,b" is replaced by the resource text looked up with
                    ' its two parts.
                    If .HeaderText.Contains(",") Then
                        .HeaderText = samm_web.web.f_str_textoDesdeArchivoRecurso(.HeaderText.Split(","c)(0), .HeaderText.Split(","c)(1))
                    End If
                End With
            Next
            grd_programacion.DataSource = dts_datos.Tables(0).DefaultView.ToTable
            grd_programacion.DataBind()
        End If
    End Sub

End Class
