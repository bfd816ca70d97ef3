SET sql_mode='MSSQL';

-- Esquema de la base de datos del modulo de contratos.
-- Se carga en una base VACIA. El servidor corre con lower_case_table_names=1.
-- Convenciones:
--   * toda tabla: id, active (1 = vigente), eid (empresa) y sus columnas;
--   * sin fecha = 1900-01-01; banderas TINYINT(1); nombres con punto entre corchetes;
--   * una vista view_<tabla> por tabla (puntos cambiados por _): todas las columnas de la
--     tabla mas las columnas de las tablas unidas, llamadas <tabla unida>_<columna>;
--   * LEFT JOIN en las vistas; las columnas unidas llevan IFNULL para no devolver NULL.
--   * sin llaves foraneas, disparadores ni indices fuera de la llave primaria.

-- =====================================================================
-- Seguridad y configuracion general
-- =====================================================================

CREATE TABLE seg_rol (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    rol VARCHAR(100) NOT NULL DEFAULT ''
);

-- Cargo del usuario; esCoordinador marca a los coordinadores de contrato.
CREATE TABLE seg_cargo (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    cargo VARCHAR(100) NOT NULL DEFAULT '',
    esCoordinador TINYINT(1) NOT NULL DEFAULT 0
);

CREATE TABLE seg_usuario (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    usuario VARCHAR(50) NOT NULL DEFAULT '',
    nombre VARCHAR(200) NOT NULL DEFAULT '',
    id_cargo INT NOT NULL DEFAULT 0,
    id_rol INT NOT NULL DEFAULT 0
);

-- Permiso de un rol: objeto (p. ej. 'cnt_visitafija') y accion (p. ej. 'crear').
CREATE TABLE seg_permiso (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_rol INT NOT NULL DEFAULT 0,
    objeto VARCHAR(100) NOT NULL DEFAULT '',
    accion VARCHAR(100) NOT NULL DEFAULT ''
);

-- Preferencias del usuario (clave/valor).
CREATE TABLE seg_preferencia (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_usuario INT NOT NULL DEFAULT 0,
    clave VARCHAR(100) NOT NULL DEFAULT '',
    valor VARCHAR(500) NOT NULL DEFAULT ''
);

-- Parametros generales (p. ej. 'NumeroCifrasDecimales', modulo 'general').
CREATE TABLE gen_config (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    parametro VARCHAR(100) NOT NULL DEFAULT '',
    modulo VARCHAR(100) NOT NULL DEFAULT '',
    valor VARCHAR(500) NOT NULL DEFAULT ''
);

-- Campos requeridos por tipo de documento.
CREATE TABLE gen_campoRequerido (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_tipoDocumento INT NOT NULL DEFAULT 0,
    columna VARCHAR(100) NOT NULL DEFAULT '',
    requerido TINYINT(1) NOT NULL DEFAULT 0
);

-- Zonas; el codigo de una subzona empieza por el de su zona padre ('01', '0101').
CREATE TABLE gen_zona (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    zona VARCHAR(100) NOT NULL DEFAULT '',
    zona_codigo VARCHAR(20) NOT NULL DEFAULT ''
);

CREATE TABLE gen_tipoServicio (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    tipoServicio VARCHAR(100) NOT NULL DEFAULT '',
    tieneGarantia TINYINT(1) NOT NULL DEFAULT 0,
    diasGarantia INT NOT NULL DEFAULT 0
);

-- Departamento que solicita. El nombre de la tabla sale de la columna id_departamentoSolicitud
-- del contrato (id_<tabla sin prefijo>).
CREATE TABLE gen_departamentoSolicitud (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    departamentoSolicitud VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE gen_bodega (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    bodega VARCHAR(100) NOT NULL DEFAULT ''
);

-- =====================================================================
-- Terceros
-- =====================================================================

CREATE TABLE ter_tercero (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    tercero VARCHAR(200) NOT NULL DEFAULT '',
    nit VARCHAR(30) NOT NULL DEFAULT ''
);

CREATE TABLE ter_sucursal (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_tercero INT NOT NULL DEFAULT 0,
    sucursal VARCHAR(200) NOT NULL DEFAULT '',
    sucursal_codigo VARCHAR(20) NOT NULL DEFAULT '',
    id_zona INT NOT NULL DEFAULT 0
);

-- =====================================================================
-- Catalogos
-- =====================================================================

CREATE TABLE cat_tipoCatalogo (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    tipoCatalogo VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE cat_subtipoCatalogo (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    subtipoCatalogo VARCHAR(100) NOT NULL DEFAULT '',
    id_tipoCatalogo INT NOT NULL DEFAULT 0
);

-- Articulos (repuestos, insumos).
CREATE TABLE cat_catalogo (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    catalogo VARCHAR(200) NOT NULL DEFAULT '',
    codigo VARCHAR(50) NOT NULL DEFAULT '',
    precio DOUBLE NOT NULL DEFAULT 0,
    id_subtipoCatalogo INT NOT NULL DEFAULT 0
);

CREATE TABLE cat_listaPrecio (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    listaPrecio VARCHAR(100) NOT NULL DEFAULT '',
    porcentajeDescuento DOUBLE NOT NULL DEFAULT 0
);

-- Temparios (rutinas de mantenimiento) con su periodo en dias y/o en horas.
CREATE TABLE [cat_catalogo.tempario] (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    [catalogo.tempario] VARCHAR(200) NOT NULL DEFAULT '',
    codigoInventario VARCHAR(50) NOT NULL DEFAULT '',
    periodoDias INT NOT NULL DEFAULT 0,
    periodoHoras INT NOT NULL DEFAULT 0,
    esCiclico TINYINT(1) NOT NULL DEFAULT 0,
    proyectar TINYINT(1) NOT NULL DEFAULT 0,
    modoAjuste INT NOT NULL DEFAULT 0,
    incluirMenores TINYINT(1) NOT NULL DEFAULT 0
);

-- Catalogo de equipos (modelos); manejaHorometro si el modelo lleva horometro. Un modelo es un
-- articulo: tiene el mismo id aqui y en cat_catalogo.
CREATE TABLE [cat_catalogo.equipo] (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    [catalogo.equipo] VARCHAR(200) NOT NULL DEFAULT '',
    manejaHorometro TINYINT(1) NOT NULL DEFAULT 0
);

-- Temparios que aplican a cada modelo de equipo.
CREATE TABLE [cat_catalogo.equipo_catalogo.tempario] (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    [id_catalogo.equipo] INT NOT NULL DEFAULT 0,
    [id_catalogo.tempario] INT NOT NULL DEFAULT 0
);

-- Articulos que consume un tempario.
CREATE TABLE cat_detalleTempario (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    [id_catalogo.tempario] INT NOT NULL DEFAULT 0,
    id_catalogo INT NOT NULL DEFAULT 0,
    cantidad DOUBLE NOT NULL DEFAULT 0
);

-- =====================================================================
-- Equipos
-- =====================================================================

-- fechaPuestaMarcha_fh admite NULL: el codigo pregunta "is not null".
CREATE TABLE equ_equipo (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    equipo VARCHAR(200) NOT NULL DEFAULT '',
    equipo_serial VARCHAR(100) NOT NULL DEFAULT '',
    [id_catalogo.equipo] INT NOT NULL DEFAULT 0,
    id_tercero INT NOT NULL DEFAULT 0,
    id_sucursal INT NOT NULL DEFAULT 0,
    id_zona INT NOT NULL DEFAULT 0,
    id_sistema INT NOT NULL DEFAULT 0,
    id_estadoEquipo INT NOT NULL DEFAULT 0,
    horometroActual DOUBLE NOT NULL DEFAULT 0,
    promedioHoras DOUBLE NOT NULL DEFAULT 0,
    ultimaLectura_fh DATETIME NOT NULL DEFAULT '1900-01-01',
    fechaPuestaMarcha_fh DATETIME NULL DEFAULT NULL
);

-- Movimientos y lecturas de horometro de los equipos.
CREATE TABLE equ_trazabilidad (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    fecha_ff DATETIME NOT NULL DEFAULT '1900-01-01',
    horometro DOUBLE NOT NULL DEFAULT 0,
    id_equipo INT NOT NULL DEFAULT 0,
    id_documento INT NOT NULL DEFAULT 0,
    id_reporteTecnico INT NOT NULL DEFAULT 0,
    id_estadoEquipo INT NOT NULL DEFAULT 0,
    id_tercero INT NOT NULL DEFAULT 0,
    id_sucursal INT NOT NULL DEFAULT 0,
    id_tipoTrazabilidad INT NOT NULL DEFAULT 0,
    esSoporte TINYINT(1) NOT NULL DEFAULT 0
);

-- =====================================================================
-- Documentos
-- =====================================================================

-- 1 = solicitud, 2 = orden de trabajo (OT).
CREATE TABLE doc_tipoDocumento (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    tipoDocumento VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE doc_subtipoDocumento (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_tipoDocumento INT NOT NULL DEFAULT 0,
    subtipoDocumento VARCHAR(100) NOT NULL DEFAULT '',
    prefijo VARCHAR(20) NOT NULL DEFAULT ''
);

CREATE TABLE doc_estadoTipoDocumento (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_tipoDocumento INT NOT NULL DEFAULT 0,
    estadoTipoDocumento VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE doc_prioridadDocumento (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_tipoDocumento INT NOT NULL DEFAULT 0,
    prioridadDocumento VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE doc_estrategiaPrioridad (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    estrategiaPrioridad VARCHAR(100) NOT NULL DEFAULT ''
);

-- Encabezado general de documento. Una OT tiene el mismo id aqui y en [doc_documento.ot].
CREATE TABLE doc_documento (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_tipoDocumento INT NOT NULL DEFAULT 0,
    id_subtipoDocumento INT NOT NULL DEFAULT 0,
    id_estadoTipoDocumento INT NOT NULL DEFAULT 0,
    prefijo VARCHAR(20) NOT NULL DEFAULT '',
    documento_numero INT NOT NULL DEFAULT 0,
    fecha_fh DATETIME NOT NULL DEFAULT '1900-01-01',
    fechaCierre_ff DATETIME NOT NULL DEFAULT '1900-01-01',
    subtotal DOUBLE NOT NULL DEFAULT 0,
    total DOUBLE NOT NULL DEFAULT 0,
    aprobado TINYINT(1) NOT NULL DEFAULT 0,
    id_usuario_aprobacion INT NOT NULL DEFAULT 0,
    fechaAprobacion_ff DATETIME NOT NULL DEFAULT '1900-01-01'
);

-- Orden de trabajo (OT): guarda sus propios datos de encabezado y el equipo.
CREATE TABLE [doc_documento.ot] (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_tipoDocumento INT NOT NULL DEFAULT 0,
    id_subtipoDocumento INT NOT NULL DEFAULT 0,
    id_estadoTipoDocumento INT NOT NULL DEFAULT 0,
    id_prioridadDocumento INT NOT NULL DEFAULT 0,
    prefijo VARCHAR(20) NOT NULL DEFAULT '',
    documento_numero INT NOT NULL DEFAULT 0,
    fecha_fh DATETIME NOT NULL DEFAULT '1900-01-01',
    fechaCierre_ff DATETIME NOT NULL DEFAULT '1900-01-01',
    id_equipo INT NOT NULL DEFAULT 0,
    id_sucursal INT NOT NULL DEFAULT 0,
    id_sistema INT NOT NULL DEFAULT 0,
    id_tercero_cliente INT NOT NULL DEFAULT 0
);

-- Temparios ejecutados en un documento (OT).
CREATE TABLE [doc_documento_catalogo.tempario] (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_documento INT NOT NULL DEFAULT 0,
    [id_catalogo.tempario] INT NOT NULL DEFAULT 0
);

-- Items (articulos) de un documento.
CREATE TABLE doc_itemDocumento (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_documento INT NOT NULL DEFAULT 0,
    id_catalogo INT NOT NULL DEFAULT 0,
    cantidad DOUBLE NOT NULL DEFAULT 0,
    precio DOUBLE NOT NULL DEFAULT 0,
    total DOUBLE NOT NULL DEFAULT 0
);

-- =====================================================================
-- Reportes tecnicos y programacion de OT
-- =====================================================================

-- numero es texto: se concatena con 'REP-'.
CREATE TABLE ort_reporteTecnico (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    numero VARCHAR(20) NOT NULL DEFAULT '',
    fecha_ff DATETIME NOT NULL DEFAULT '1900-01-01',
    horometro DOUBLE NOT NULL DEFAULT 0,
    observacion VARCHAR(1000) NOT NULL DEFAULT ''
);

-- Una fila por OT, articulo (id_catalogo) y tecnico (id_tercero) del reporte.
CREATE TABLE ort_programacion (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_reporteTecnico INT NOT NULL DEFAULT 0,
    [id_documento.ot] INT NOT NULL DEFAULT 0,
    [id_catalogo.tempario] INT NOT NULL DEFAULT 0,
    id_equipo INT NOT NULL DEFAULT 0,
    fecha_ff DATETIME NOT NULL DEFAULT '1900-01-01',
    id_catalogo INT NOT NULL DEFAULT 0,
    id_tercero INT NOT NULL DEFAULT 0
);

-- =====================================================================
-- Contratos
-- =====================================================================

CREATE TABLE cnt_tipoContrato (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    tipoContrato VARCHAR(100) NOT NULL DEFAULT ''
);

-- id_tercero: cliente; id_tercero_servicio: proveedor que presta el servicio.
-- id_subtipoDocumento: subtipo de las OT; id_subtipoDocumento_solicitud: subtipo de solicitud.
CREATE TABLE cnt_contrato (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    contrato VARCHAR(200) NOT NULL DEFAULT '',
    numero VARCHAR(50) NOT NULL DEFAULT '',
    fechaInicio_ff DATETIME NOT NULL DEFAULT '1900-01-01',
    fechaFin_ff DATETIME NOT NULL DEFAULT '1900-01-01',
    id_tercero INT NOT NULL DEFAULT 0,
    id_tercero_servicio INT NOT NULL DEFAULT 0,
    id_tipoContrato INT NOT NULL DEFAULT 0,
    id_tipoServicio INT NOT NULL DEFAULT 0,
    id_subtipoDocumento INT NOT NULL DEFAULT 0,
    id_estadoTipoDocumento_inicial INT NOT NULL DEFAULT 0,
    id_departamentoSolicitud INT NOT NULL DEFAULT 0,
    id_usuario_coordinador INT NOT NULL DEFAULT 0,
    id_subtipoDocumento_solicitud INT NOT NULL DEFAULT 0
);

CREATE TABLE cnt_contrato_sucursal (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_contrato INT NOT NULL DEFAULT 0,
    id_sucursal INT NOT NULL DEFAULT 0,
    precioVisita DOUBLE NOT NULL DEFAULT 0,
    precioServicio DOUBLE NOT NULL DEFAULT 0,
    presupuesto DOUBLE NOT NULL DEFAULT 0
);

-- Afiliacion: regla de generacion de visitas de un grupo de equipos del contrato.
-- [id_catalogo.tempario] = 0: todos los temparios del equipo.
CREATE TABLE cnt_contratoDetalleVisita (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_contrato INT NOT NULL DEFAULT 0,
    [id_catalogo.tempario] INT NOT NULL DEFAULT 0,
    porTrabajo TINYINT(1) NOT NULL DEFAULT 0,
    incluirMenores TINYINT(1) NOT NULL DEFAULT 0,
    frecuencia INT NOT NULL DEFAULT 0,
    cadaN DOUBLE NOT NULL DEFAULT 0,
    dia INT NOT NULL DEFAULT 0,
    aproximarA INT NOT NULL DEFAULT 0,
    estrategia INT NOT NULL DEFAULT 0,
    fecha_ff DATETIME NOT NULL DEFAULT '1900-01-01'
);

-- Equipo afiliado al contrato.
CREATE TABLE cnt_contratoEquipo (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_contrato INT NOT NULL DEFAULT 0,
    id_equipo INT NOT NULL DEFAULT 0,
    id_contratoDetalleVisita INT NOT NULL DEFAULT 0,
    promedio DOUBLE NOT NULL DEFAULT 0,
    precioVisita DOUBLE NOT NULL DEFAULT 0,
    precioServicio DOUBLE NOT NULL DEFAULT 0,
    fecha_ff DATETIME NOT NULL DEFAULT '1900-01-01'
);

-- Proveedor propio de un tempario para un equipo del contrato.
CREATE TABLE cnt_configContrato (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_contratoEquipo INT NOT NULL DEFAULT 0,
    [id_catalogo.tempario] INT NOT NULL DEFAULT 0,
    id_tercero_proveedor INT NOT NULL DEFAULT 0
);

-- Visita programada. id_contratoDetalleVisita = 0: creada a mano; > 0: generada.
CREATE TABLE cnt_visitaFija (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    visitaFija VARCHAR(500) NOT NULL DEFAULT '',
    esPorTrabajo TINYINT(1) NOT NULL DEFAULT 0,
    fecha_ff DATETIME NOT NULL DEFAULT '1900-01-01',
    horometro DOUBLE NOT NULL DEFAULT 0,
    id_contratoEquipo INT NOT NULL DEFAULT 0,
    id_contratoDetalleVisita INT NOT NULL DEFAULT 0,
    [id_catalogo.tempario] INT NOT NULL DEFAULT 0,
    [id_documento.ot] INT NOT NULL DEFAULT 0
);

-- Articulos de una visita.
CREATE TABLE cnt_visitaFija_catalogo (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_visitaFija INT NOT NULL DEFAULT 0,
    id_catalogo INT NOT NULL DEFAULT 0,
    cantidad DOUBLE NOT NULL DEFAULT 0,
    precio DOUBLE NOT NULL DEFAULT 0
);

-- Fecha original de una visita corrida.
CREATE TABLE cnt_corrimientoVisitaFija (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_visitaFija INT NOT NULL DEFAULT 0,
    fechaOriginal_ff DATETIME NOT NULL DEFAULT '1900-01-01'
);

CREATE TABLE cnt_contrato_tipoServicio (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_contrato INT NOT NULL DEFAULT 0,
    id_tipoServicio INT NOT NULL DEFAULT 0,
    id_listaPrecio INT NOT NULL DEFAULT 0
);

-- Tiempo limite de respuesta (horas) por prioridad.
CREATE TABLE cnt_tiempoRespuesta (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_contrato INT NOT NULL DEFAULT 0,
    id_prioridadDocumento INT NOT NULL DEFAULT 0,
    id_estrategiaPrioridad INT NOT NULL DEFAULT 0,
    tiempoLimite INT NOT NULL DEFAULT 0
);

CREATE TABLE cnt_pagosContrato (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_contrato INT NOT NULL DEFAULT 0,
    pagosContrato VARCHAR(200) NOT NULL DEFAULT '',
    valor DOUBLE NOT NULL DEFAULT 0,
    fecha_ff DATETIME NOT NULL DEFAULT '1900-01-01'
);

-- Repuestos incluidos en el contrato.
CREATE TABLE cnt_contrato_catalogo (
    id INT AUTO_INCREMENT PRIMARY KEY,
    active TINYINT(1) NOT NULL DEFAULT 1,
    eid VARCHAR(20) NOT NULL DEFAULT '',
    id_contrato INT NOT NULL DEFAULT 0,
    id_catalogo INT NOT NULL DEFAULT 0,
    incluida DOUBLE NOT NULL DEFAULT 0,
    consumida DOUBLE NOT NULL DEFAULT 0,
    saldo DOUBLE NOT NULL DEFAULT 0,
    precioVenta DOUBLE NOT NULL DEFAULT 0,
    notas VARCHAR(1000) NOT NULL DEFAULT ''
);

-- =====================================================================
-- Vistas (una por tabla)
-- =====================================================================

CREATE VIEW view_seg_rol AS
SELECT t.* FROM seg_rol t;

CREATE VIEW view_seg_cargo AS
SELECT t.* FROM seg_cargo t;

CREATE VIEW view_seg_usuario AS
SELECT t.*,
    IFNULL(c.cargo, '') AS seg_cargo_cargo,
    IFNULL(c.esCoordinador, 0) AS seg_cargo_esCoordinador,
    IFNULL(r.rol, '') AS seg_rol_rol
FROM seg_usuario t
LEFT JOIN seg_cargo c ON c.id = t.id_cargo
LEFT JOIN seg_rol r ON r.id = t.id_rol;

CREATE VIEW view_seg_permiso AS
SELECT t.*, IFNULL(r.rol, '') AS seg_rol_rol
FROM seg_permiso t
LEFT JOIN seg_rol r ON r.id = t.id_rol;

CREATE VIEW view_seg_preferencia AS
SELECT t.* FROM seg_preferencia t;

CREATE VIEW view_gen_config AS
SELECT t.* FROM gen_config t;

CREATE VIEW view_gen_campoRequerido AS
SELECT t.* FROM gen_campoRequerido t;

CREATE VIEW view_gen_zona AS
SELECT t.* FROM gen_zona t;

CREATE VIEW view_gen_tipoServicio AS
SELECT t.* FROM gen_tipoServicio t;

CREATE VIEW view_gen_departamentoSolicitud AS
SELECT t.* FROM gen_departamentoSolicitud t;

CREATE VIEW view_gen_bodega AS
SELECT t.* FROM gen_bodega t;

CREATE VIEW view_ter_tercero AS
SELECT t.* FROM ter_tercero t;

CREATE VIEW view_ter_sucursal AS
SELECT t.*,
    IFNULL(te.tercero, '') AS ter_tercero_tercero,
    IFNULL(z.zona, '') AS gen_zona_zona
FROM ter_sucursal t
LEFT JOIN ter_tercero te ON te.id = t.id_tercero
LEFT JOIN gen_zona z ON z.id = t.id_zona;

CREATE VIEW view_cat_tipoCatalogo AS
SELECT t.* FROM cat_tipoCatalogo t;

CREATE VIEW view_cat_subtipoCatalogo AS
SELECT t.*, IFNULL(tc.tipoCatalogo, '') AS cat_tipoCatalogo_tipoCatalogo
FROM cat_subtipoCatalogo t
LEFT JOIN cat_tipoCatalogo tc ON tc.id = t.id_tipoCatalogo;

CREATE VIEW view_cat_catalogo AS
SELECT t.*,
    IFNULL(sc.subtipoCatalogo, '') AS cat_subtipoCatalogo_subtipoCatalogo,
    IFNULL(sc.id_tipoCatalogo, 0) AS cat_subtipoCatalogo_id_tipoCatalogo,
    IFNULL(tc.tipoCatalogo, '') AS cat_tipoCatalogo_tipoCatalogo
FROM cat_catalogo t
LEFT JOIN cat_subtipoCatalogo sc ON sc.id = t.id_subtipoCatalogo
LEFT JOIN cat_tipoCatalogo tc ON tc.id = sc.id_tipoCatalogo;

CREATE VIEW view_cat_listaPrecio AS
SELECT t.* FROM cat_listaPrecio t;

CREATE VIEW view_cat_catalogo_tempario AS
SELECT t.* FROM [cat_catalogo.tempario] t;

CREATE VIEW view_cat_catalogo_equipo AS
SELECT t.* FROM [cat_catalogo.equipo] t;

CREATE VIEW view_cat_catalogo_equipo_catalogo_tempario AS
SELECT t.*,
    IFNULL(ce.[catalogo.equipo], '') AS [cat_catalogo.equipo_catalogo.equipo],
    IFNULL(ct.[catalogo.tempario], '') AS [cat_catalogo.tempario_catalogo.tempario],
    IFNULL(ct.proyectar, 0) AS [cat_catalogo.tempario_proyectar],
    IFNULL(ct.periodoDias, 0) AS [cat_catalogo.tempario_periodoDias],
    IFNULL(ct.periodoHoras, 0) AS [cat_catalogo.tempario_periodoHoras]
FROM [cat_catalogo.equipo_catalogo.tempario] t
LEFT JOIN [cat_catalogo.equipo] ce ON ce.id = t.[id_catalogo.equipo]
LEFT JOIN [cat_catalogo.tempario] ct ON ct.id = t.[id_catalogo.tempario];

CREATE VIEW view_cat_detalleTempario AS
SELECT t.*,
    IFNULL(ct.[catalogo.tempario], '') AS [cat_catalogo.tempario_catalogo.tempario],
    IFNULL(c.catalogo, '') AS cat_catalogo_catalogo
FROM cat_detalleTempario t
LEFT JOIN [cat_catalogo.tempario] ct ON ct.id = t.[id_catalogo.tempario]
LEFT JOIN cat_catalogo c ON c.id = t.id_catalogo;

CREATE VIEW view_equ_equipo AS
SELECT t.*,
    IFNULL(ce.[catalogo.equipo], '') AS [cat_catalogo.equipo_catalogo.equipo],
    IFNULL(ce.manejaHorometro, 0) AS [cat_catalogo.equipo_manejaHorometro],
    IFNULL(te.tercero, '') AS ter_tercero_tercero,
    IFNULL(s.sucursal, '') AS ter_sucursal_sucursal,
    IFNULL(z.zona, '') AS gen_zona_zona,
    IFNULL(z.zona_codigo, '') AS gen_zona_zona_codigo
FROM equ_equipo t
LEFT JOIN [cat_catalogo.equipo] ce ON ce.id = t.[id_catalogo.equipo]
LEFT JOIN ter_tercero te ON te.id = t.id_tercero
LEFT JOIN ter_sucursal s ON s.id = t.id_sucursal
LEFT JOIN gen_zona z ON z.id = t.id_zona;

CREATE VIEW view_equ_trazabilidad AS
SELECT t.*, IFNULL(e.equipo, '') AS equ_equipo_equipo
FROM equ_trazabilidad t
LEFT JOIN equ_equipo e ON e.id = t.id_equipo;

CREATE VIEW view_doc_tipoDocumento AS
SELECT t.* FROM doc_tipoDocumento t;

CREATE VIEW view_doc_subtipoDocumento AS
SELECT t.*, IFNULL(td.tipoDocumento, '') AS doc_tipoDocumento_tipoDocumento
FROM doc_subtipoDocumento t
LEFT JOIN doc_tipoDocumento td ON td.id = t.id_tipoDocumento;

CREATE VIEW view_doc_estadoTipoDocumento AS
SELECT t.*, IFNULL(td.tipoDocumento, '') AS doc_tipoDocumento_tipoDocumento
FROM doc_estadoTipoDocumento t
LEFT JOIN doc_tipoDocumento td ON td.id = t.id_tipoDocumento;

CREATE VIEW view_doc_prioridadDocumento AS
SELECT t.*, IFNULL(td.tipoDocumento, '') AS doc_tipoDocumento_tipoDocumento
FROM doc_prioridadDocumento t
LEFT JOIN doc_tipoDocumento td ON td.id = t.id_tipoDocumento;

CREATE VIEW view_doc_estrategiaPrioridad AS
SELECT t.* FROM doc_estrategiaPrioridad t;

CREATE VIEW view_doc_documento AS
SELECT t.*,
    IFNULL(td.tipoDocumento, '') AS doc_tipoDocumento_tipoDocumento,
    IFNULL(sd.subtipoDocumento, '') AS doc_subtipoDocumento_subtipoDocumento,
    IFNULL(ed.estadoTipoDocumento, '') AS doc_estadoTipoDocumento_estadoTipoDocumento
FROM doc_documento t
LEFT JOIN doc_tipoDocumento td ON td.id = t.id_tipoDocumento
LEFT JOIN doc_subtipoDocumento sd ON sd.id = t.id_subtipoDocumento
LEFT JOIN doc_estadoTipoDocumento ed ON ed.id = t.id_estadoTipoDocumento;

-- El codigo nombra las columnas propias de la OT como doc_documento_ot_<columna>.
-- No debe tener [id_catalogo.tempario]: una subconsulta lo usa sin calificar.
CREATE VIEW view_doc_documento_ot AS
SELECT t.*,
    t.prefijo AS doc_documento_ot_prefijo,
    t.documento_numero AS doc_documento_ot_documento_numero,
    t.fechaCierre_ff AS doc_documento_ot_fechaCierre_ff,
    IFNULL(e.equipo, '') AS equ_equipo_equipo,
    IFNULL(sd.subtipoDocumento, '') AS doc_subtipoDocumento_subtipoDocumento,
    IFNULL(ed.estadoTipoDocumento, '') AS doc_estadoTipoDocumento_estadoTipoDocumento
FROM [doc_documento.ot] t
LEFT JOIN equ_equipo e ON e.id = t.id_equipo
LEFT JOIN doc_subtipoDocumento sd ON sd.id = t.id_subtipoDocumento
LEFT JOIN doc_estadoTipoDocumento ed ON ed.id = t.id_estadoTipoDocumento;

CREATE VIEW view_doc_documento_catalogo_tempario AS
SELECT t.*, IFNULL(ct.[catalogo.tempario], '') AS [cat_catalogo.tempario_catalogo.tempario]
FROM [doc_documento_catalogo.tempario] t
LEFT JOIN [cat_catalogo.tempario] ct ON ct.id = t.[id_catalogo.tempario];

CREATE VIEW view_doc_itemDocumento AS
SELECT t.*, IFNULL(c.catalogo, '') AS cat_catalogo_catalogo
FROM doc_itemDocumento t
LEFT JOIN cat_catalogo c ON c.id = t.id_catalogo;

CREATE VIEW view_ort_reporteTecnico AS
SELECT t.* FROM ort_reporteTecnico t;

CREATE VIEW view_ort_programacion AS
SELECT t.*,
    IFNULL(r.numero, '') AS ort_reporteTecnico_numero,
    IFNULL(ct.[catalogo.tempario], '') AS [cat_catalogo.tempario_catalogo.tempario]
FROM ort_programacion t
LEFT JOIN ort_reporteTecnico r ON r.id = t.id_reporteTecnico
LEFT JOIN [cat_catalogo.tempario] ct ON ct.id = t.[id_catalogo.tempario];

CREATE VIEW view_cnt_tipoContrato AS
SELECT t.* FROM cnt_tipoContrato t;

-- Los textos *_aux son los que muestra la configuracion del contrato.
CREATE VIEW view_cnt_contrato AS
SELECT t.*,
    IFNULL(te.tercero, '') AS ter_tercero_tercero,
    IFNULL(ts.tercero, '') AS ter_tercero_servicio_tercero,
    IFNULL(gs.tipoServicio, '') AS gen_tipoServicio_tipoServicio,
    IFNULL(tc.tipoContrato, '') AS cnt_tipoContrato_tipoContrato,
    IFNULL(sd.subtipoDocumento, '') AS subtipoDocumento_aux,
    IFNULL(ed.estadoTipoDocumento, '') AS estadoTipoDocumento_inicial_aux,
    IFNULL(gs.tipoServicio, '') AS tipoServicio_aux,
    IFNULL(ds.departamentoSolicitud, '') AS departamentoSolicitud_aux,
    IFNULL(u.nombre, '') AS usuario_coordinador_aux,
    IFNULL(ss.subtipoDocumento, '') AS subtipoDocumento_solicitud_aux
FROM cnt_contrato t
LEFT JOIN ter_tercero te ON te.id = t.id_tercero
LEFT JOIN ter_tercero ts ON ts.id = t.id_tercero_servicio
LEFT JOIN gen_tipoServicio gs ON gs.id = t.id_tipoServicio
LEFT JOIN cnt_tipoContrato tc ON tc.id = t.id_tipoContrato
LEFT JOIN doc_subtipoDocumento sd ON sd.id = t.id_subtipoDocumento
LEFT JOIN doc_estadoTipoDocumento ed ON ed.id = t.id_estadoTipoDocumento_inicial
LEFT JOIN gen_departamentoSolicitud ds ON ds.id = t.id_departamentoSolicitud
LEFT JOIN seg_usuario u ON u.id = t.id_usuario_coordinador
LEFT JOIN doc_subtipoDocumento ss ON ss.id = t.id_subtipoDocumento_solicitud;

CREATE VIEW view_cnt_contrato_sucursal AS
SELECT t.*,
    IFNULL(s.sucursal, '') AS ter_sucursal_sucursal,
    IFNULL(s.sucursal_codigo, '') AS ter_sucursal_sucursal_codigo,
    IFNULL(s.id_tercero, 0) AS ter_sucursal_id_tercero,
    IFNULL(c.numero, '') AS cnt_contrato_numero
FROM cnt_contrato_sucursal t
LEFT JOIN ter_sucursal s ON s.id = t.id_sucursal
LEFT JOIN cnt_contrato c ON c.id = t.id_contrato;

CREATE VIEW view_cnt_contratoDetalleVisita AS
SELECT t.*,
    IFNULL(c.numero, '') AS cnt_contrato_numero,
    IFNULL(ct.[catalogo.tempario], '') AS [cat_catalogo.tempario_catalogo.tempario]
FROM cnt_contratoDetalleVisita t
LEFT JOIN cnt_contrato c ON c.id = t.id_contrato
LEFT JOIN [cat_catalogo.tempario] ct ON ct.id = t.[id_catalogo.tempario];

CREATE VIEW view_cnt_contratoEquipo AS
SELECT t.*,
    IFNULL(e.equipo, '') AS equ_equipo_equipo,
    IFNULL(e.equipo_serial, '') AS equ_equipo_equipo_serial,
    IFNULL(e.id_tercero, 0) AS equ_equipo_id_tercero,
    IFNULL(e.id_sucursal, 0) AS equ_equipo_id_sucursal,
    IFNULL(e.[id_catalogo.equipo], 0) AS [equ_equipo_id_catalogo.equipo],
    IFNULL(e.id_zona, 0) AS equ_equipo_id_zona,
    IFNULL(c.contrato, '') AS cnt_contrato_contrato,
    IFNULL(c.numero, '') AS cnt_contrato_numero,
    IFNULL(c.fechaInicio_ff, CAST('1900-01-01' AS DATETIME)) AS cnt_contrato_fechaInicio_ff,
    IFNULL(c.fechaFin_ff, CAST('1900-01-01' AS DATETIME)) AS cnt_contrato_fechaFin_ff
FROM cnt_contratoEquipo t
LEFT JOIN equ_equipo e ON e.id = t.id_equipo
LEFT JOIN cnt_contrato c ON c.id = t.id_contrato;

CREATE VIEW view_cnt_configContrato AS
SELECT t.*,
    IFNULL(p.tercero, '') AS ter_tercero_proveedor_tercero,
    IFNULL(ct.[catalogo.tempario], '') AS [cat_catalogo.tempario_catalogo.tempario]
FROM cnt_configContrato t
LEFT JOIN ter_tercero p ON p.id = t.id_tercero_proveedor
LEFT JOIN [cat_catalogo.tempario] ct ON ct.id = t.[id_catalogo.tempario];

-- Sin OT, doc_documento_ot_documento_numero vale 0 y el prefijo ''.
-- gen_zona_id es la zona del equipo.
-- Las visitas eliminadas (desactivadas) salen de la lista de visitas y de sus conteos.
CREATE VIEW view_cnt_visitaFija AS
SELECT t.*,
    IFNULL(ct.[catalogo.tempario], '') AS [cat_catalogo.tempario_catalogo.tempario],
    IFNULL(ot.prefijo, '') AS doc_documento_ot_prefijo,
    IFNULL(ot.documento_numero, 0) AS doc_documento_ot_documento_numero,
    IFNULL(ot.fechaCierre_ff, CAST('1900-01-01' AS DATETIME)) AS doc_documento_ot_fechaCierre_ff,
    IFNULL(ce.id_contrato, 0) AS cnt_contratoEquipo_id_contrato,
    IFNULL(ce.id_equipo, 0) AS cnt_contratoEquipo_id_equipo,
    IFNULL(e.equipo, '') AS equ_equipo_equipo,
    IFNULL(z.id, 0) AS gen_zona_id
FROM cnt_visitaFija t
LEFT JOIN [cat_catalogo.tempario] ct ON ct.id = t.[id_catalogo.tempario]
LEFT JOIN [doc_documento.ot] ot ON ot.id = t.[id_documento.ot]
LEFT JOIN cnt_contratoEquipo ce ON ce.id = t.id_contratoEquipo
LEFT JOIN equ_equipo e ON e.id = ce.id_equipo
LEFT JOIN gen_zona z ON z.id = e.id_zona
WHERE t.active = 1;

CREATE VIEW view_cnt_visitaFija_catalogo AS
SELECT t.*, IFNULL(c.catalogo, '') AS cat_catalogo_catalogo
FROM cnt_visitaFija_catalogo t
LEFT JOIN cat_catalogo c ON c.id = t.id_catalogo;

CREATE VIEW view_cnt_corrimientoVisitaFija AS
SELECT t.* FROM cnt_corrimientoVisitaFija t;

CREATE VIEW view_cnt_contrato_tipoServicio AS
SELECT t.*,
    IFNULL(gs.tipoServicio, '') AS gen_tipoServicio_tipoServicio,
    IFNULL(gs.tieneGarantia, 0) AS gen_tipoServicio_tieneGarantia,
    IFNULL(gs.diasGarantia, 0) AS gen_tipoServicio_diasGarantia,
    IFNULL(lp.listaPrecio, '') AS cat_listaPrecio_listaPrecio,
    IFNULL(lp.porcentajeDescuento, 0) AS cat_listaPrecio_porcentajeDescuento
FROM cnt_contrato_tipoServicio t
LEFT JOIN gen_tipoServicio gs ON gs.id = t.id_tipoServicio
LEFT JOIN cat_listaPrecio lp ON lp.id = t.id_listaPrecio;

CREATE VIEW view_cnt_tiempoRespuesta AS
SELECT t.*,
    IFNULL(pd.prioridadDocumento, '') AS doc_prioridadDocumento_prioridadDocumento,
    IFNULL(ep.estrategiaPrioridad, '') AS doc_estrategiaPrioridad_estrategiaPrioridad
FROM cnt_tiempoRespuesta t
LEFT JOIN doc_prioridadDocumento pd ON pd.id = t.id_prioridadDocumento
LEFT JOIN doc_estrategiaPrioridad ep ON ep.id = t.id_estrategiaPrioridad;

CREATE VIEW view_cnt_pagosContrato AS
SELECT t.* FROM cnt_pagosContrato t;

CREATE VIEW view_cnt_contrato_catalogo AS
SELECT t.*, IFNULL(c.catalogo, '') AS cat_catalogo_catalogo
FROM cnt_contrato_catalogo t
LEFT JOIN cat_catalogo c ON c.id = t.id_catalogo;

-- =====================================================================
-- Funciones
-- =====================================================================

-- Horometro de la visita.
CREATE FUNCTION f_horometrovisita(p_id INT) RETURNS DOUBLE
READS SQL DATA
RETURN IFNULL((SELECT v.horometro FROM cnt_visitaFija v WHERE v.id = p_id), 0);

-- Horometro registrado por la trazabilidad de la OT (ultima lectura vigente); 0 si no hay.
CREATE FUNCTION f_horometroservicio(p_id INT) RETURNS DOUBLE
READS SQL DATA
RETURN IFNULL((SELECT z.horometro FROM equ_trazabilidad z
               WHERE z.id_documento = p_id AND z.active = 1
               ORDER BY z.fecha_ff DESC, z.id DESC LIMIT 1), 0);
