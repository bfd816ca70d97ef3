Imports System.Data
Imports capadatos.samm_datos

Namespace samm_logica

    Partial Public Class Contrato

        ''' <summary>
        ''' Indica si el contrato tiene órdenes de trabajo después de la fecha dada.
        ''' </summary>
        Public Function f_bol_otsContrato(ByVal p_int_idContrato As Integer, ByVal p_dat_fecha As DateTime, ByVal p_str_eid As String) As Boolean
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Ajusta las visitas del contrato a su nueva fecha de fin.
        ''' </summary>
        Public Shared Sub s_ajustarCronogramaXContrato(ByVal p_obj_contrato As cnt_contrato, ByVal p_bol_ajustarManuales As Boolean, ByVal p_int_ajustarFecha As Integer, ByVal p_str_eidContratoEquipo As String, ByVal p_str_eidTempario As String, ByVal p_str_eidEquipo As String, ByVal p_str_licencia As String, ByVal p_int_idUsuario As Integer)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Ajusta el cronograma desde una nueva lectura del horómetro de la visita.
        ''' </summary>
        Public Shared Sub s_ajustarCronograma(ByVal p_int_idVisita As Integer, ByVal p_int_idUsuario As Integer, ByVal p_dat_fecha As Date, ByVal p_dbl_promedio As Double, ByVal p_dbl_horometro As Double, ByVal p_bol_ajustarManuales As Boolean, ByVal p_str_licencia As String, ByVal p_str_eidTempario As String, ByVal p_str_eidEquipo As String, ByVal p_str_eidContrato As String)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Ajusta por fecha el cronograma del equipo del contrato.
        ''' </summary>
        Public Shared Sub s_ajustarCronograma(ByVal p_obj_contratoEquipo As cnt_contratoEquipo, ByVal p_int_idUsuario As Integer, ByVal p_bol_ajustarManuales As Boolean, ByVal p_int_idTempario As Integer, ByVal p_str_licencia As String, ByVal p_str_eidTempario As String, ByVal p_str_eidEquipo As String, ByVal p_str_eidContrato As String)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Indica si se puede crear la orden de trabajo de la visita.
        ''' </summary>
        Public Shared Function f_bol_validarCrear_OT(ByVal p_obj_visita As cnt_visitaFija) As Boolean
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Corre la visita a la fecha dada (y las siguientes, si se pide).
        ''' </summary>
        Public Shared Function f_str_ejecutarCorrimiento(ByVal p_bol_corrimiento As Boolean, ByVal p_bol_siguientes As Boolean, ByVal p_int_idVisita As Integer, ByVal p_int_idUsuario As Integer, ByVal p_dat_fecha As Date, ByVal p_str_licencia As String, ByVal p_str_eid As String) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Periodo en días que rige un tempario; p_str_motivo dice cuál rige.
        ''' </summary>
        Public Shared Function f_dbl_calcularPeriodo(ByVal p_obj_manejaHorometro As Object, ByVal p_obj_periodoDias As Object, ByVal p_obj_periodoHoras As Object, ByVal p_obj_promedioHoras As Object, ByRef p_str_motivo As String) As Double
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Genera las visitas de los equipos de una afiliación; "" o una clave de res_etiquetas_ort.
        ''' </summary>
        Public Function f_str_generarVisitas(ByVal p_obj_detalle As cnt_contratoDetalleVisita, ByVal p_int_idTempario As Integer, ByVal p_dtt_equipos As DataTable, ByVal p_dtt_temparios As DataTable, ByVal p_bol_nuevas As Boolean, ByVal p_int_idContratoEquipo As Integer, ByVal p_dat_desde As Date, ByVal p_str_eidTempario As String, ByVal p_str_eidContrato As String, ByVal p_str_licencia As String, ByVal p_bol_ajuste As Boolean, ByVal p_int_idUsuario As Integer, ByVal p_dbl_horometro As Double, ByVal p_bol_ajustarManuales As Boolean) As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
