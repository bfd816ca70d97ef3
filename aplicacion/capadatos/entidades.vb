Imports System.Data

Namespace capadatos.samm_datos

    ''' <summary>
    ''' Tabla cnt_contrato_sucursal: sucursal de un contrato con sus precios.
    ''' </summary>
    Public Class cnt_contrato_sucursal
        Inherits entidad

        ''' <summary>
        ''' Columna precioVisita.
        ''' </summary>
        Public Property a_dbl_precioVisita As Double

        ''' <summary>
        ''' Columna precioServicio.
        ''' </summary>
        Public Property a_dbl_precioServicio As Double

        ''' <summary>
        ''' Columna presupuesto.
        ''' </summary>
        Public Property a_dbl_presupuesto As Double

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contrato_sucursal", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contrato_sucursal", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_contrato_sucursales(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_contrato_sucursal", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_contratoEquipo: equipo afiliado a un contrato.
    ''' </summary>
    Public Class cnt_contratoEquipo
        Inherits entidad

        ''' <summary>
        ''' Columna precioVisita.
        ''' </summary>
        Public Property a_dbl_precioVisita As Double

        ''' <summary>
        ''' Columna precioServicio.
        ''' </summary>
        Public Property a_dbl_precioServicio As Double

        ''' <summary>
        ''' Columna promedio.
        ''' </summary>
        Public Property a_dbl_promedio As Double

        ''' <summary>
        ''' Columna id_contrato.
        ''' </summary>
        Public Property a_int_id_contrato As Integer

        ''' <summary>
        ''' Columna id_equipo.
        ''' </summary>
        Public Property a_int_id_equipo As Integer

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contratoEquipo", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contratoEquipo", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_contratoEquipos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_contratoEquipo", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_contrato: contrato.
    ''' </summary>
    Public Class cnt_contrato
        Inherits entidad

        ''' <summary>
        ''' Columna fechaInicio_ff.
        ''' </summary>
        Public Property a_dat_fechaInicio_ff As Date

        ''' <summary>
        ''' Columna fechaFin_ff.
        ''' </summary>
        Public Property a_dat_fechaFin_ff As Date

        ''' <summary>
        ''' Columna id_subtipoDocumento.
        ''' </summary>
        Public Property a_int_id_subtipoDocumento As Integer

        ''' <summary>
        ''' Columna id_estadoTipoDocumento_inicial.
        ''' </summary>
        Public Property a_int_id_estadoTipoDocumento_inicial As Integer

        ''' <summary>
        ''' Columna id_tipoServicio.
        ''' </summary>
        Public Property a_int_id_tipoServicio As Integer

        ''' <summary>
        ''' Columna id_departamentoSolicitud.
        ''' </summary>
        Public Property a_int_id_departamentoSolicitud As Integer

        ''' <summary>
        ''' Columna id_usuario_coordinador.
        ''' </summary>
        Public Property a_int_id_usuario_coordinador As Integer

        ''' <summary>
        ''' Columna id_subtipoDocumento_solicitud.
        ''' </summary>
        Public Property a_int_id_subtipoDocumento_solicitud As Integer

        ''' <summary>
        ''' Columna subtipoDocumento_aux.
        ''' </summary>
        Public Property a_str_subtipoDocumento_aux As String

        ''' <summary>
        ''' Columna estadoTipoDocumento_inicial_aux.
        ''' </summary>
        Public Property a_str_estadoTipoDocumento_inicial_aux As String

        ''' <summary>
        ''' Columna tipoServicio_aux.
        ''' </summary>
        Public Property a_str_tipoServicio_aux As String

        ''' <summary>
        ''' Columna departamentoSolicitud_aux.
        ''' </summary>
        Public Property a_str_departamentoSolicitud_aux As String

        ''' <summary>
        ''' Columna usuario_coordinador_aux.
        ''' </summary>
        Public Property a_str_usuario_coordinador_aux As String

        ''' <summary>
        ''' Columna subtipoDocumento_solicitud_aux.
        ''' </summary>
        Public Property a_str_subtipoDocumento_solicitud_aux As String

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contrato", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contrato", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_contratos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_contrato", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_contratoDetalleVisita: estrategia de visitas de una afiliación.
    ''' </summary>
    Public Class cnt_contratoDetalleVisita
        Inherits entidad

        ''' <summary>
        ''' Columna porTrabajo.
        ''' </summary>
        Public Property a_bol_porTrabajo As Boolean

        ''' <summary>
        ''' Columna incluirMenores.
        ''' </summary>
        Public Property a_bol_incluirMenores As Boolean

        ''' <summary>
        ''' Columna frecuencia.
        ''' </summary>
        Public Property a_int_frecuencia As Integer

        ''' <summary>
        ''' Columna cadaN.
        ''' </summary>
        Public Property a_dbl_cadaN As Double

        ''' <summary>
        ''' Columna dia.
        ''' </summary>
        Public Property a_int_dia As Integer

        ''' <summary>
        ''' Columna aproximarA.
        ''' </summary>
        Public Property a_int_aproximarA As Integer

        ''' <summary>
        ''' Columna estrategia.
        ''' </summary>
        Public Property a_int_estrategia As Integer

        ''' <summary>
        ''' Columna fecha_ff.
        ''' </summary>
        Public Property a_dat_fecha_ff As Date

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contratoDetalleVisita", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contratoDetalleVisita", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_contratoDetalleVisitas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_contratoDetalleVisita", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_visitaFija: visita programada de un equipo del contrato.
    ''' </summary>
    Public Class cnt_visitaFija
        Inherits entidad

        ''' <summary>
        ''' Columna id_contratoEquipo.
        ''' </summary>
        Public Property a_int_id_contratoEquipo As Integer

        ''' <summary>
        ''' Columna id_contratoDetalleVisita.
        ''' </summary>
        Public Property a_int_id_contratoDetalleVisita As Integer

        ''' <summary>
        ''' Columna id_catalogo.tempario.
        ''' </summary>
        Public Property a_int_id_catalogo_tempario As Integer

        ''' <summary>
        ''' Columna id_documento.ot.
        ''' </summary>
        Public Property a_int_id_documento_ot As Integer

        ''' <summary>
        ''' Columna visitaFija.
        ''' </summary>
        Public Property a_str_visitaFija As String

        ''' <summary>
        ''' Columna esPorTrabajo.
        ''' </summary>
        Public Property a_bol_esPorTrabajo As Boolean

        ''' <summary>
        ''' Columna fecha_ff.
        ''' </summary>
        Public Property a_dat_fecha_ff As Date

        ''' <summary>
        ''' Columna horometro.
        ''' </summary>
        Public Property a_dbl_horometro As Double

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_visitaFija", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_visitaFija", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_visitaFijas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_visitaFija", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_visitaFija_catalogo: repuesto de una visita.
    ''' </summary>
    Public Class cnt_visitaFija_catalogo
        Inherits entidad

        ''' <summary>
        ''' Columna id_catalogo.
        ''' </summary>
        Public Property a_int_id_catalogo As Integer

        ''' <summary>
        ''' Columna id_visitaFija.
        ''' </summary>
        Public Property a_int_id_visitaFija As Integer

        ''' <summary>
        ''' Columna cantidad.
        ''' </summary>
        Public Property a_dbl_cantidad As Double

        ''' <summary>
        ''' Columna precio.
        ''' </summary>
        Public Property a_dbl_precio As Double

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_visitaFija_catalogo", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_visitaFija_catalogo", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_visitaFija_catalogos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_visitaFija_catalogo", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_corrimientoVisitaFija: corrimiento de la fecha de una visita.
    ''' </summary>
    Public Class cnt_corrimientoVisitaFija
        Inherits entidad

        ''' <summary>
        ''' Columna id_visitaFija.
        ''' </summary>
        Public Property a_int_id_visitaFija As Integer

        ''' <summary>
        ''' Columna fechaOriginal_ff.
        ''' </summary>
        Public Property a_dat_fechaOriginal_ff As Date

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_corrimientoVisitaFija", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_corrimientoVisitaFija", p_int_id, p_int_idUsuario)
        End Sub

    End Class

    ''' <summary>
    ''' Tabla cnt_contrato_tipoServicio: tipo de servicio de un contrato.
    ''' </summary>
    Public Class cnt_contrato_tipoServicio
        Inherits entidad

        ''' <summary>
        ''' Columna id_contrato.
        ''' </summary>
        Public Property a_int_id_contrato As Integer

        ''' <summary>
        ''' Columna id_tipoServicio.
        ''' </summary>
        Public Property a_int_id_tipoServicio As Integer

        ''' <summary>
        ''' Columna id_listaPrecio.
        ''' </summary>
        Public Property a_int_id_listaPrecio As Integer

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contrato_tipoServicio", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contrato_tipoServicio", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_contrato_tipoServicios(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_contrato_tipoServicio", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_tiempoRespuesta: tiempo de respuesta de un contrato.
    ''' </summary>
    Public Class cnt_tiempoRespuesta
        Inherits entidad

        ''' <summary>
        ''' Columna id_contrato.
        ''' </summary>
        Public Property a_int_id_contrato As Integer

        ''' <summary>
        ''' Columna id_prioridadDocumento.
        ''' </summary>
        Public Property a_int_id_prioridadDocumento As Integer

        ''' <summary>
        ''' Columna id_estrategiaPrioridad.
        ''' </summary>
        Public Property a_int_id_estrategiaPrioridad As Integer

        ''' <summary>
        ''' Columna tiempoLimite.
        ''' </summary>
        Public Property a_int_tiempoLimite As Integer

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_tiempoRespuesta", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_tiempoRespuesta", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_tiempoRespuestas(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_tiempoRespuesta", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_pagosContrato: pago de un contrato.
    ''' </summary>
    Public Class cnt_pagosContrato
        Inherits entidad

        ''' <summary>
        ''' Columna id_contrato.
        ''' </summary>
        Public Property a_int_id_contrato As Integer

        ''' <summary>
        ''' Columna pagosContrato.
        ''' </summary>
        Public Property a_str_pagosContrato As String

        ''' <summary>
        ''' Columna fecha_ff.
        ''' </summary>
        Public Property a_dat_fecha_ff As Date

        ''' <summary>
        ''' Columna valor.
        ''' </summary>
        Public Property a_dbl_valor As Double

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_pagosContrato", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_pagosContrato", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_pagosContratos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_pagosContrato", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cnt_contrato_catalogo: repuesto incluido en un contrato.
    ''' </summary>
    Public Class cnt_contrato_catalogo
        Inherits entidad

        ''' <summary>
        ''' Columna id_contrato.
        ''' </summary>
        Public Property a_int_id_contrato As Integer

        ''' <summary>
        ''' Columna id_catalogo.
        ''' </summary>
        Public Property a_int_id_catalogo As Integer

        ''' <summary>
        ''' Columna incluida.
        ''' </summary>
        Public Property a_dbl_incluida As Double

        ''' <summary>
        ''' Columna consumida.
        ''' </summary>
        Public Property a_dbl_consumida As Double

        ''' <summary>
        ''' Columna saldo.
        ''' </summary>
        Public Property a_dbl_saldo As Double

        ''' <summary>
        ''' Columna precioVenta.
        ''' </summary>
        Public Property a_dbl_precioVenta As Double

        ''' <summary>
        ''' Columna notas.
        ''' </summary>
        Public Property a_str_notas As String

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contrato_catalogo", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cnt_contrato_catalogo", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcnt_contrato_catalogos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cnt_contrato_catalogo", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla ter_tercero: tercero.
    ''' </summary>
    Public Class ter_tercero
        Inherits entidad

        ''' <summary>
        ''' Columna tercero.
        ''' </summary>
        Public Property a_str_tercero As String

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("ter_tercero", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("ter_tercero", p_int_id, p_int_idUsuario)
        End Sub

    End Class

    ''' <summary>
    ''' Tabla ter_sucursal: sucursal de un tercero.
    ''' </summary>
    Public Class ter_sucursal
        Inherits entidad

        ''' <summary>
        ''' Columna sucursal.
        ''' </summary>
        Public Property a_str_sucursal As String

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("ter_sucursal", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("ter_sucursal", p_int_id, p_int_idUsuario)
        End Sub

    End Class

    ''' <summary>
    ''' Tabla equ_equipo: equipo.
    ''' </summary>
    Public Class equ_equipo
        Inherits entidad

        ''' <summary>
        ''' Columna equipo.
        ''' </summary>
        Public Property a_str_equipo As String

        ''' <summary>
        ''' Columna equipo_serial.
        ''' </summary>
        Public Property a_str_equipo_serial As String

        ''' <summary>
        ''' Columna id_catalogo.equipo.
        ''' </summary>
        Public Property a_int_id_catalogo_equipo As Integer

        ''' <summary>
        ''' Columna id_tercero.
        ''' </summary>
        Public Property a_int_id_tercero As Integer

        ''' <summary>
        ''' Columna id_sucursal.
        ''' </summary>
        Public Property a_int_id_sucursal As Integer

        ''' <summary>
        ''' Columna id_sistema.
        ''' </summary>
        Public Property a_int_id_sistema As Integer

        ''' <summary>
        ''' Columna id_estadoEquipo.
        ''' </summary>
        Public Property a_int_id_estadoEquipo As Integer

        ''' <summary>
        ''' Columna horometroActual.
        ''' </summary>
        Public Property a_dbl_horometroActual As Double

        ''' <summary>
        ''' Columna promedioHoras.
        ''' </summary>
        Public Property a_dbl_promedioHoras As Double

        ''' <summary>
        ''' Columna ultimaLectura_fh.
        ''' </summary>
        Public Property a_dat_ultimaLectura_fh As Date

        ''' <summary>
        ''' Columna fechaPuestaMarcha_fh.
        ''' </summary>
        Public Property a_dat_fechaPuestaMarcha_fh As Date

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("equ_equipo", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("equ_equipo", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttequ_equipos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("equ_equipo", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla equ_trazabilidad: movimiento (trazabilidad) de un equipo.
    ''' </summary>
    Public Class equ_trazabilidad
        Inherits entidad

        ''' <summary>
        ''' Columna id_equipo.
        ''' </summary>
        Public Property a_int_id_equipo As Integer

        ''' <summary>
        ''' Columna id_documento.
        ''' </summary>
        Public Property a_int_id_documento As Integer

        ''' <summary>
        ''' Columna id_reporteTecnico.
        ''' </summary>
        Public Property a_int_id_reporteTecnico As Integer

        ''' <summary>
        ''' Columna id_tipoTrazabilidad.
        ''' </summary>
        Public Property a_int_id_tipoTrazabilidad As Integer

        ''' <summary>
        ''' Columna id_estadoEquipo.
        ''' </summary>
        Public Property a_int_id_estadoEquipo As Integer

        ''' <summary>
        ''' Columna id_tercero.
        ''' </summary>
        Public Property a_int_id_tercero As Integer

        ''' <summary>
        ''' Columna id_sucursal.
        ''' </summary>
        Public Property a_int_id_sucursal As Integer

        ''' <summary>
        ''' Columna fecha_ff.
        ''' </summary>
        Public Property a_dat_fecha_ff As Date

        ''' <summary>
        ''' Columna horometro.
        ''' </summary>
        Public Property a_dbl_horometro As Double

        ''' <summary>
        ''' Columna esSoporte.
        ''' </summary>
        Public Property a_bol_esSoporte As Boolean

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("equ_trazabilidad", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("equ_trazabilidad", p_int_id, p_int_idUsuario)
        End Sub

    End Class

    ''' <summary>
    ''' Tabla cat_catalogo: ítem del catálogo.
    ''' </summary>
    Public Class cat_catalogo
        Inherits entidad

        ''' <summary>
        ''' Columna catalogo.
        ''' </summary>
        Public Property a_str_catalogo As String

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cat_catalogo", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cat_catalogo", p_int_id, p_int_idUsuario)
        End Sub

    End Class

    ''' <summary>
    ''' Tabla cat_catalogo.tempario: tempario (rutina de mantenimiento).
    ''' </summary>
    Public Class cat_catalogo_tempario
        Inherits entidad

        ''' <summary>
        ''' Columna periodoDias.
        ''' </summary>
        Public Property a_int_periodoDias As Integer

        ''' <summary>
        ''' Columna periodoHoras.
        ''' </summary>
        Public Property a_int_periodoHoras As Integer

        ''' <summary>
        ''' Columna esCiclico.
        ''' </summary>
        Public Property a_bol_esCiclico As Boolean

        ''' <summary>
        ''' Columna modoAjuste.
        ''' </summary>
        Public Property a_int_modoAjuste As Integer

        ''' <summary>
        ''' Columna incluirMenores.
        ''' </summary>
        Public Property a_bol_incluirMenores As Boolean

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cat_catalogo.tempario", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cat_catalogo.tempario", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcat_catalogo_temparios(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cat_catalogo.tempario", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla cat_catalogo.equipo: catálogo de equipos.
    ''' </summary>
    Public Class cat_catalogo_equipo
        Inherits entidad

        ''' <summary>
        ''' Columna manejaHorometro.
        ''' </summary>
        Public Property a_bol_manejaHorometro As Boolean

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cat_catalogo.equipo", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cat_catalogo.equipo", p_int_id, p_int_idUsuario)
        End Sub

    End Class

    ''' <summary>
    ''' Tabla cat_detalleTempario: ítem de catálogo de un tempario.
    ''' </summary>
    Public Class cat_detalleTempario
        Inherits entidad

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("cat_detalleTempario", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("cat_detalleTempario", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttcat_detalleTemparios(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("cat_detalleTempario", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla doc_documento: documento.
    ''' </summary>
    Public Class doc_documento
        Inherits entidad

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("doc_documento", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("doc_documento", p_int_id, p_int_idUsuario)
        End Sub

    End Class

    ''' <summary>
    ''' Tabla doc_documento.ot: orden de trabajo.
    ''' </summary>
    Public Class doc_documento_ot
        Inherits entidad

        ''' <summary>
        ''' Columna id_subtipoDocumento.
        ''' </summary>
        Public Property a_int_id_subtipoDocumento As Integer

        ''' <summary>
        ''' Columna id_tipodocumento.
        ''' </summary>
        Public Property a_int_id_tipodocumento As Integer

        ''' <summary>
        ''' Columna id_estadoTipoDocumento.
        ''' </summary>
        Public Property a_int_id_estadoTipoDocumento As Integer

        ''' <summary>
        ''' Columna prefijo.
        ''' </summary>
        Public Property a_str_prefijo As String

        ''' <summary>
        ''' Columna documento_numero.
        ''' </summary>
        Public Property a_int_documento_numero As Integer

        ''' <summary>
        ''' Columna fecha_fh.
        ''' </summary>
        Public Property a_dat_fecha_fh As Date

        ''' <summary>
        ''' Columna id_equipo.
        ''' </summary>
        Public Property a_int_id_equipo As Integer

        ''' <summary>
        ''' Columna id_sucursal.
        ''' </summary>
        Public Property a_int_id_sucursal As Integer

        ''' <summary>
        ''' Columna id_sistema.
        ''' </summary>
        Public Property a_int_id_sistema As Integer

        ''' <summary>
        ''' Columna id_tercero_cliente.
        ''' </summary>
        Public Property a_int_id_tercero_cliente As Integer

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("doc_documento.ot", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("doc_documento.ot", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttdoc_documento_otes(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("doc_documento.ot", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla doc_subtipoDocumento: subtipo de documento.
    ''' </summary>
    Public Class doc_subtipoDocumento
        Inherits entidad

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("doc_subtipoDocumento", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("doc_subtipoDocumento", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttdoc_subtipoDocumentos(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("doc_subtipoDocumento", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla doc_documento_catalogo.tempario: tempario de una orden de trabajo.
    ''' </summary>
    Public Class doc_documento_catalogo_tempario
        Inherits entidad

        ''' <summary>
        ''' Columna id_documento.
        ''' </summary>
        Public Property a_int_id_documento As Integer

        ''' <summary>
        ''' Columna id_catalogo.tempario.
        ''' </summary>
        Public Property a_int_id_catalogo_tempario As Integer

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("doc_documento_catalogo.tempario", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("doc_documento_catalogo.tempario", p_int_id, p_int_idUsuario)
        End Sub

    End Class

    ''' <summary>
    ''' Tabla ort_programacion: programación de un reporte técnico.
    ''' </summary>
    Public Class ort_programacion
        Inherits entidad

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("ort_programacion", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("ort_programacion", p_int_id, p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Filas de la vista de la tabla (campos, filtro y orden tal como se pasan).
        ''' </summary>
        Public Shared Function f_dttort_programaciones(ByVal p_str_filtro As String, ByVal p_str_orden As String, ByVal p_str_campos As String, ByVal p_str_eid As String) As DataTable
            Return f_dtt_listar("ort_programacion", p_str_filtro, p_str_orden, p_str_campos, p_str_eid)
        End Function

    End Class

    ''' <summary>
    ''' Tabla gen_bodega: bodega.
    ''' </summary>
    Public Class gen_bodega
        Inherits entidad

        ''' <summary>
        ''' Registro nuevo y vacío.
        ''' </summary>
        Public Sub New(ByVal p_int_idUsuario As Integer)
            MyBase.New("gen_bodega", p_int_idUsuario)
        End Sub

        ''' <summary>
        ''' Registro con ese id.
        ''' </summary>
        Public Sub New(ByVal p_int_id As Integer, ByVal p_int_idUsuario As Integer)
            MyBase.New("gen_bodega", p_int_id, p_int_idUsuario)
        End Sub

    End Class

End Namespace
