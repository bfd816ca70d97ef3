SET sql_mode='MSSQL';
SET NAMES utf8mb4;

-- Datos de demostración (empresa '1'). Se cargan después de schema.sql.

-- ---------------------------------------------------------------------
-- Seguridad y configuracion
-- ---------------------------------------------------------------------

INSERT INTO seg_rol (id, eid, rol) VALUES
    (1, '1', 'Administrador de contratos'),
    (2, '1', 'Consulta');

INSERT INTO seg_cargo (id, eid, cargo, esCoordinador) VALUES
    (1, '1', 'Coordinador de mantenimiento', 1),
    (2, '1', 'Técnico de campo', 0);

INSERT INTO seg_usuario (id, eid, usuario, nombre, id_cargo, id_rol) VALUES
    (1, '1', 'ana', 'Ana Coordinadora', 1, 1),
    (2, '1', 'carlos', 'Carlos Técnico', 2, 2);

-- El rol 1 tiene todos los permisos que pide el modulo.
INSERT INTO seg_permiso (eid, id_rol, objeto, accion) VALUES
    ('1', 1, 'cnt_visitafija', 'crear'),
    ('1', 1, 'cnt_visitafija', 'editar'),
    ('1', 1, 'cnt_visitafija', 'eliminar'),
    ('1', 1, 'cnt_visitafija', 'ajustarCronograma'),
    ('1', 1, 'doc_documento_ot', 'crear');

INSERT INTO seg_preferencia (eid, id_usuario, clave, valor) VALUES
    ('1', 1, 'cnt_subtipoDocumento', '3'),
    ('1', 1, 'verAutomaticamente2', '1');

INSERT INTO gen_config (eid, parametro, modulo, valor) VALUES
    ('1', 'NumeroCifrasDecimales', 'general', '2');

INSERT INTO gen_campoRequerido (eid, id_tipoDocumento, columna, requerido) VALUES
    ('1', 2, 'id_subtipoDocumento', 1),
    ('1', 2, 'id_estadoTipoDocumento', 1),
    ('1', 2, 'id_tipoServicio', 1),
    ('1', 2, 'id_usuario_coordinador', 0),
    ('1', 2, 'id_departamentoSolicitud', 0);

-- Zonas y subzonas: el código de la subzona empieza por el de la zona. El filtro por zona
-- busca el código en cualquier posición (like '%código%'): ningún código contiene a otro ajeno.
INSERT INTO gen_zona (id, eid, zona, zona_codigo) VALUES
    (1, '1', 'Región Andina', '01'),
    (2, '1', 'Bogotá', '0101'),
    (3, '1', 'Medellín', '0102'),
    (4, '1', 'Región Caribe', '03'),
    (5, '1', 'Barranquilla', '0303');

INSERT INTO gen_tipoServicio (id, eid, tipoServicio, tieneGarantia, diasGarantia) VALUES
    (1, '1', 'Mantenimiento preventivo', 1, 30),
    (2, '1', 'Mantenimiento correctivo', 1, 90),
    (3, '1', 'Instalación', 0, 0);

INSERT INTO gen_departamentoSolicitud (id, eid, departamentoSolicitud) VALUES
    (1, '1', 'Operaciones'),
    (2, '1', 'Mantenimiento'),
    (3, '1', 'Compras');

INSERT INTO gen_bodega (id, eid, bodega) VALUES
    (1, '1', 'Bodega principal');

-- ---------------------------------------------------------------------
-- Terceros: 1 cliente, 2 y 3 proveedores
-- ---------------------------------------------------------------------

INSERT INTO ter_tercero (id, eid, tercero, nit) VALUES
    (1, '1', 'Industrias Andinas S.A.S.', '900123456-1'),
    (2, '1', 'Servicios Técnicos del Norte Ltda.', '800987654-3'),
    (3, '1', 'Refrigeración Total S.A.', '901555222-7');

INSERT INTO ter_sucursal (id, eid, id_tercero, sucursal, sucursal_codigo, id_zona) VALUES
    (1, '1', 1, 'Planta Bogotá', 'IA-01', 2),
    (2, '1', 1, 'Centro de distribución Medellín', 'IA-02', 3),
    (3, '1', 1, 'Bodega Barranquilla', 'IA-03', 5),
    (4, '1', 2, 'Sede principal', 'STN-01', 5),
    (5, '1', 3, 'Oficina Bogotá', 'RT-01', 2);

-- ---------------------------------------------------------------------
-- Catalogos
-- ---------------------------------------------------------------------

INSERT INTO cat_tipoCatalogo (id, eid, tipoCatalogo) VALUES
    (1, '1', 'Repuesto'),
    (2, '1', 'Insumo'),
    (3, '1', 'Equipo');

INSERT INTO cat_subtipoCatalogo (id, eid, subtipoCatalogo, id_tipoCatalogo) VALUES
    (1, '1', 'Filtros', 1),
    (2, '1', 'Correas', 1),
    (3, '1', 'Lubricantes y refrigerantes', 2),
    (4, '1', 'Equipos', 3);

INSERT INTO cat_catalogo (id, eid, catalogo, codigo, precio, id_subtipoCatalogo) VALUES
    (1, '1', 'Filtro de aceite', 'REP-001', 45000, 1),
    (2, '1', 'Filtro de aire', 'REP-002', 38000, 1),
    (3, '1', 'Correa de transmisión', 'REP-003', 72000, 2),
    (4, '1', 'Aceite 15W40 (galón)', 'INS-001', 95000, 3),
    (5, '1', 'Refrigerante R-410A (kg)', 'INS-002', 60000, 3),
    (6, '1', 'Montacargas eléctrico 2,5 t', 'EQU-001', 0, 4),
    (7, '1', 'Aire acondicionado 24000 BTU', 'EQU-002', 0, 4),
    (8, '1', 'Compresor de aire 10 HP', 'EQU-003', 0, 4);

INSERT INTO cat_listaPrecio (id, eid, listaPrecio, porcentajeDescuento) VALUES
    (1, '1', 'Lista general', 0),
    (2, '1', 'Lista preferencial', 10);

-- Temparios: 1, 2 y 5 por dias; 3 y 4 por horas.
INSERT INTO [cat_catalogo.tempario] (id, eid, [catalogo.tempario], codigoInventario, periodoDias, periodoHoras, esCiclico, proyectar, modoAjuste, incluirMenores) VALUES
    (1, '1', 'Mantenimiento preventivo mensual', 'TMP-001', 30, 0, 1, 1, 0, 0),
    (2, '1', 'Mantenimiento preventivo trimestral', 'TMP-002', 90, 0, 1, 1, 0, 1),
    (3, '1', 'Servicio de 250 horas', 'TMP-003', 0, 250, 1, 1, 1, 0),
    (4, '1', 'Servicio de 1000 horas', 'TMP-004', 0, 1000, 1, 1, 1, 1),
    (5, '1', 'Revisión anual', 'TMP-005', 365, 0, 0, 1, 0, 0);

-- Modelos de equipo, con el id de su articulo en cat_catalogo: solo el 6 maneja horometro.
INSERT INTO [cat_catalogo.equipo] (id, eid, [catalogo.equipo], manejaHorometro) VALUES
    (6, '1', 'Montacargas eléctrico 2,5 t', 1),
    (7, '1', 'Aire acondicionado 24000 BTU', 0),
    (8, '1', 'Compresor de aire 10 HP', 0);

INSERT INTO [cat_catalogo.equipo_catalogo.tempario] (eid, [id_catalogo.equipo], [id_catalogo.tempario]) VALUES
    ('1', 6, 3),
    ('1', 6, 4),
    ('1', 6, 5),
    ('1', 7, 1),
    ('1', 7, 2),
    ('1', 8, 2),
    ('1', 8, 5);

INSERT INTO cat_detalleTempario (eid, [id_catalogo.tempario], id_catalogo, cantidad) VALUES
    ('1', 1, 2, 1),
    ('1', 2, 2, 1),
    ('1', 2, 3, 1),
    ('1', 3, 1, 1),
    ('1', 3, 4, 2),
    ('1', 4, 1, 1),
    ('1', 4, 2, 1),
    ('1', 4, 4, 4),
    ('1', 5, 5, 2);

-- ---------------------------------------------------------------------
-- Equipos del cliente (el 1 lleva horometro)
-- ---------------------------------------------------------------------

INSERT INTO equ_equipo (id, eid, equipo, equipo_serial, [id_catalogo.equipo], id_tercero, id_sucursal, id_zona, horometroActual, promedioHoras, ultimaLectura_fh, fechaPuestaMarcha_fh) VALUES
    (1, '1', 'Montacargas MC-01', 'MC25-0001', 6, 1, 1, 2, 1520, 8, '2026-11-30', '2025-06-01'),
    (2, '1', 'Aire acondicionado oficina gerencia', 'AA24-1001', 7, 1, 1, 2, 0, 0, '1900-01-01', NULL),
    (3, '1', 'Aire acondicionado sala de ventas', 'AA24-1002', 7, 1, 2, 3, 0, 0, '1900-01-01', '2024-03-15'),
    (4, '1', 'Compresor línea de empaque', 'CP10-0501', 8, 1, 3, 5, 0, 0, '1900-01-01', NULL);

-- Lecturas del montacargas; la del 2026-09-10 es la de la OT 1 (reporte tecnico 1).
INSERT INTO equ_trazabilidad (eid, fecha_ff, horometro, id_equipo, id_documento, id_reporteTecnico, id_tercero, id_sucursal, id_tipoTrazabilidad) VALUES
    ('1', '2026-01-15', 1100, 1, 0, 0, 1, 1, 0),
    ('1', '2026-06-30', 1310, 1, 0, 0, 1, 1, 0),
    ('1', '2026-09-10', 1420, 1, 1, 1, 1, 1, 1),
    ('1', '2026-11-30', 1520, 1, 0, 0, 1, 1, 0);

-- ---------------------------------------------------------------------
-- Documentos: 1 = solicitud, 2 = OT
-- ---------------------------------------------------------------------

INSERT INTO doc_tipoDocumento (id, eid, tipoDocumento) VALUES
    (1, '1', 'Solicitud'),
    (2, '1', 'Orden de trabajo');

INSERT INTO doc_subtipoDocumento (id, eid, id_tipoDocumento, subtipoDocumento, prefijo) VALUES
    (1, '1', 1, 'Solicitud de servicio', 'SOL'),
    (2, '1', 1, 'Solicitud de garantía', 'SGA'),
    (3, '1', 2, 'OT preventiva', 'OT'),
    (4, '1', 2, 'OT correctiva', 'OTC');

INSERT INTO doc_estadoTipoDocumento (id, eid, id_tipoDocumento, estadoTipoDocumento) VALUES
    (1, '1', 2, 'Abierta'),
    (2, '1', 2, 'En ejecución'),
    (3, '1', 2, 'Cerrada'),
    (4, '1', 1, 'Radicada');

INSERT INTO doc_prioridadDocumento (id, eid, id_tipoDocumento, prioridadDocumento) VALUES
    (1, '1', 2, 'Alta'),
    (2, '1', 2, 'Media'),
    (3, '1', 2, 'Baja'),
    (4, '1', 1, 'Normal');

INSERT INTO doc_estrategiaPrioridad (id, eid, estrategiaPrioridad) VALUES
    (1, '1', 'Horas calendario'),
    (2, '1', 'Horas hábiles');

-- OT 1 (cerrada) del montacargas: mismo id en doc_documento y [doc_documento.ot].
INSERT INTO doc_documento (id, eid, id_tipoDocumento, id_subtipoDocumento, id_estadoTipoDocumento, prefijo, documento_numero, fecha_fh, fechaCierre_ff, subtotal, total) VALUES
    (1, '1', 2, 3, 3, 'OT', 1001, '2026-09-08 08:00', '2026-09-10', 235000, 235000);

INSERT INTO [doc_documento.ot] (id, eid, id_tipoDocumento, id_subtipoDocumento, id_estadoTipoDocumento, id_prioridadDocumento, prefijo, documento_numero, fecha_fh, fechaCierre_ff, id_equipo, id_sucursal, id_sistema, id_tercero_cliente) VALUES
    (1, '1', 2, 3, 3, 2, 'OT', 1001, '2026-09-08 08:00', '2026-09-10', 1, 1, 0, 1);

-- OT 2 (abierta) del compresor, para junio de 2027 (visita 9): el contrato no puede terminar antes.
INSERT INTO doc_documento (id, eid, id_tipoDocumento, id_subtipoDocumento, id_estadoTipoDocumento, prefijo, documento_numero, fecha_fh) VALUES
    (2, '1', 2, 3, 1, 'OT', 1002, '2027-06-14 08:00');

INSERT INTO [doc_documento.ot] (id, eid, id_tipoDocumento, id_subtipoDocumento, id_estadoTipoDocumento, id_prioridadDocumento, prefijo, documento_numero, fecha_fh, id_equipo, id_sucursal, id_sistema, id_tercero_cliente) VALUES
    (2, '1', 2, 3, 1, 2, 'OT', 1002, '2027-06-14 08:00', 4, 3, 0, 1);

INSERT INTO [doc_documento_catalogo.tempario] (eid, id_documento, [id_catalogo.tempario]) VALUES
    ('1', 1, 3);

INSERT INTO doc_itemDocumento (eid, id_documento, id_catalogo, cantidad, precio, total) VALUES
    ('1', 1, 1, 1, 45000, 45000),
    ('1', 1, 4, 2, 95000, 190000);

INSERT INTO ort_reporteTecnico (id, eid, numero, fecha_ff, horometro) VALUES
    (1, '1', '0001', '2026-09-10', 1420);

INSERT INTO ort_programacion (eid, id_reporteTecnico, [id_documento.ot], [id_catalogo.tempario], id_equipo, fecha_ff) VALUES
    ('1', 1, 1, 3, 1, '2026-09-10');

-- ---------------------------------------------------------------------
-- Contratos: 1 vigente (CNT-001); 2 anterior, ya vencido
-- ---------------------------------------------------------------------

INSERT INTO cnt_tipoContrato (id, eid, tipoContrato) VALUES
    (1, '1', 'Mantenimiento integral'),
    (2, '1', 'Solo mano de obra');

INSERT INTO cnt_contrato (id, eid, contrato, numero, fechaInicio_ff, fechaFin_ff, id_tercero, id_tercero_servicio, id_tipoContrato, id_tipoServicio, id_subtipoDocumento, id_estadoTipoDocumento_inicial, id_departamentoSolicitud, id_usuario_coordinador, id_subtipoDocumento_solicitud) VALUES
    (1, '1', 'Mantenimiento de equipos Industrias Andinas', 'CNT-001', '2026-01-01', '2027-12-31', 1, 2, 1, 1, 3, 1, 2, 1, 1),
    (2, '1', 'Mantenimiento aires acondicionados 2024-2025', 'CNT-000', '2024-01-01', '2025-12-31', 1, 3, 2, 1, 3, 1, 2, 1, 1);

INSERT INTO cnt_contrato_sucursal (eid, id_contrato, id_sucursal, precioVisita, precioServicio, presupuesto) VALUES
    ('1', 1, 1, 150000, 250000, 5000000),
    ('1', 1, 2, 120000, 200000, 3000000),
    ('1', 1, 3, 180000, 300000, 4000000);

-- Afiliaciones: 1 por tempario (semanal cada 4, lunes); 2 por periodo (mensual).
INSERT INTO cnt_contratoDetalleVisita (id, eid, id_contrato, [id_catalogo.tempario], porTrabajo, incluirMenores, frecuencia, cadaN, dia, aproximarA, estrategia, fecha_ff) VALUES
    (1, '1', 1, 0, 1, 1, 1, 4, 2, 0, 1, '2026-01-15'),
    (2, '1', 1, 0, 0, 0, 2, 1, 2, 0, 1, '2026-02-01');

INSERT INTO cnt_contratoEquipo (id, eid, id_contrato, id_equipo, id_contratoDetalleVisita, promedio, precioVisita, precioServicio, fecha_ff) VALUES
    (1, '1', 1, 1, 1, 8, 150000, 250000, '2026-01-15'),
    (2, '1', 1, 2, 2, 0, 150000, 250000, '2026-01-15'),
    (3, '1', 1, 3, 2, 0, 120000, 200000, '2026-02-01'),
    (4, '1', 1, 4, 0, 0, 180000, 300000, '2026-03-01'),
    (5, '1', 2, 2, 0, 0, 100000, 180000, '2024-01-15');

-- El compresor tiene un proveedor propio para la revision anual.
INSERT INTO cnt_configContrato (eid, id_contratoEquipo, [id_catalogo.tempario], id_tercero_proveedor) VALUES
    ('1', 4, 5, 3);

-- Visitas: 1 y 8 manuales; las demas generadas; la 2 tiene la OT 1.
INSERT INTO cnt_visitaFija (id, eid, visitaFija, esPorTrabajo, fecha_ff, horometro, id_contratoEquipo, id_contratoDetalleVisita, [id_catalogo.tempario], [id_documento.ot]) VALUES
    (1, '1', 'Visita de diagnóstico solicitada por el cliente', 0, '2026-02-10', 0, 2, 0, 1, 0),
    (2, '1', 'Servicio de 250 horas', 1, '2026-09-08', 1400, 1, 1, 3, 1),
    (3, '1', 'Servicio de 250 horas', 1, '2027-01-08', 1650, 1, 1, 3, 0),
    (4, '1', 'Servicio de 1000 horas', 1, '2027-03-15', 2000, 1, 1, 4, 0),
    (5, '1', 'Mantenimiento preventivo mensual', 0, '2026-12-14', 0, 2, 2, 1, 0),
    (6, '1', 'Mantenimiento preventivo mensual', 0, '2027-01-11', 0, 2, 2, 1, 0),
    (7, '1', 'Mantenimiento preventivo trimestral', 0, '2026-12-21', 0, 3, 2, 2, 0),
    (8, '1', 'Revisión anual del compresor', 0, '2026-12-18', 0, 4, 0, 5, 0);

-- Visita 9: la del compresor con la OT 2.
INSERT INTO cnt_visitaFija (id, eid, visitaFija, esPorTrabajo, fecha_ff, horometro, id_contratoEquipo, id_contratoDetalleVisita, [id_catalogo.tempario], [id_documento.ot]) VALUES
    (9, '1', 'Revisión del compresor con OT', 0, '2027-06-14', 0, 4, 0, 5, 2);

INSERT INTO cnt_visitaFija_catalogo (eid, id_visitaFija, id_catalogo, cantidad, precio) VALUES
    ('1', 2, 1, 1, 45000),
    ('1', 2, 4, 2, 95000),
    ('1', 8, 5, 2, 60000);

-- La visita 5 se corrio del 2026-12-07 al 2026-12-14.
INSERT INTO cnt_corrimientoVisitaFija (eid, id_visitaFija, fechaOriginal_ff) VALUES
    ('1', 5, '2026-12-07');

INSERT INTO cnt_contrato_tipoServicio (eid, id_contrato, id_tipoServicio, id_listaPrecio) VALUES
    ('1', 1, 1, 2),
    ('1', 1, 2, 1);

INSERT INTO cnt_tiempoRespuesta (eid, id_contrato, id_prioridadDocumento, id_estrategiaPrioridad, tiempoLimite) VALUES
    ('1', 1, 1, 1, 4),
    ('1', 1, 2, 2, 8),
    ('1', 1, 3, 2, 24);

INSERT INTO cnt_pagosContrato (eid, id_contrato, pagosContrato, valor, fecha_ff) VALUES
    ('1', 1, 'Anticipo', 5000000, '2026-01-10'),
    ('1', 1, 'Pago primer semestre', 7500000, '2026-07-10'),
    ('1', 1, 'Pago tercer trimestre', 3750000, '2026-10-10');

INSERT INTO cnt_contrato_catalogo (eid, id_contrato, id_catalogo, incluida, consumida, saldo, precioVenta, notas) VALUES
    ('1', 1, 1, 12, 1, 11, 45000, 'Filtros para el montacargas'),
    ('1', 1, 4, 24, 2, 22, 95000, 'Aceite para cambios de 250 horas'),
    ('1', 1, 5, 10, 0, 10, 60000, '');
