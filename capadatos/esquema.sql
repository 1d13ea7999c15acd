-- Esquema de samm: tablas y vistas view_<tabla>. SQL comun que SQLite ejecuta (lo usa el sustituto de SQL Server en stubs/SqlServerSqlite).
-- Convenciones: fechas TEXT 'yyyy-MM-dd HH:mm:ss', booleanos INTEGER 0/1, decimales REAL.

CREATE TABLE gen_config (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  nombre TEXT,
  seccion TEXT,
  valor TEXT
);

CREATE TABLE gen_registroNoEditable (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  tabla TEXT,
  uid_registro TEXT
);

CREATE TABLE gen_zona (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  zona TEXT
);

CREATE TABLE seg_perfil (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  perfil TEXT,
  paraCliente INTEGER DEFAULT 0,
  paraProveedor INTEGER DEFAULT 0
);

CREATE TABLE seg_cargo (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  cargo TEXT
);

CREATE TABLE seg_usuario (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  usuario TEXT,
  nombre TEXT,
  id_perfil INTEGER,
  id_rol INTEGER,
  id_cargo INTEGER,
  habilitado INTEGER DEFAULT 0,
  accesoActivo INTEGER DEFAULT 0
);

CREATE TABLE seg_permiso (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  id_rol INTEGER,
  objeto TEXT,
  accion TEXT
);

CREATE TABLE ter_estadoTercero (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  estadoTercero TEXT
);

CREATE TABLE ter_naturalezaTercero (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  naturalezaTercero TEXT
);

CREATE TABLE ter_sector (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  sector TEXT
);

CREATE TABLE cat_listaprecio (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  listaprecio TEXT
);

CREATE TABLE ter_tercero (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  tercero TEXT,
  tercero_codigo TEXT,
  tercero_nit TEXT,
  tercero_nombreCorto TEXT,
  clasificacion TEXT,
  contacto TEXT,
  direccion TEXT,
  email TEXT,
  fax TEXT,
  telefono TEXT,
  website TEXT,
  representante TEXT,
  notas TEXT,
  id_zona INTEGER,
  id_estadoTercero INTEGER,
  id_naturalezaTercero INTEGER,
  esCliente INTEGER DEFAULT 0,
  esProveedor INTEGER DEFAULT 0,
  esProspecto INTEGER DEFAULT 0,
  esFabricante INTEGER DEFAULT 0,
  esTransportador INTEGER DEFAULT 0,
  esEmpresaPropia INTEGER DEFAULT 0
);

CREATE TABLE ter_tercero_sector (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  id_tercero INTEGER,
  id_sector INTEGER
);

CREATE TABLE ter_tercero_listaprecio (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  id_tercero INTEGER,
  id_listaprecio INTEGER
);

CREATE TABLE ter_contacto (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  contacto TEXT,
  id_tercero INTEGER,
  id_usuario INTEGER,
  id_cargoContacto INTEGER,
  telefono TEXT,
  Fax TEXT,
  Email TEXT,
  Direccion TEXT,
  accesoActivo INTEGER DEFAULT 0
);

CREATE TABLE ter_sucursal (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  sucursal TEXT,
  sucursal_nit TEXT,
  id_tercero INTEGER,
  id_sucursalPadre INTEGER,
  id_zona INTEGER,
  id_ciudad INTEGER,
  id_estadoTercero INTEGER,
  contacto TEXT,
  telefono TEXT,
  fax TEXT,
  email TEXT,
  direccion TEXT,
  esPrincipal INTEGER DEFAULT 0,
  esFacturacion INTEGER DEFAULT 0,
  esEnvio INTEGER DEFAULT 0,
  id_listaprecio INTEGER,
  id_vendedor INTEGER
);

CREATE TABLE ter_contacto_sucursal (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  id_contacto INTEGER,
  id_sucursal INTEGER
);

CREATE TABLE doc_subtipoDocumento (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  subtipoDocumento TEXT,
  id_tipoDocumento INTEGER
);

CREATE TABLE doc_estadoTipoDocumento (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  estadoTipoDocumento TEXT,
  estadoTipoDocumento_codigo TEXT,
  id_tipoDocumento INTEGER
);

CREATE TABLE doc_flujoDocumento (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  id_subtipoDocumento_origen INTEGER,
  id_estadoTipoDocumento_origen INTEGER,
  id_subtipoDocumento_destino INTEGER
);

CREATE TABLE doc_documento (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  documento_numero TEXT,
  id_tipodocumento INTEGER,
  id_subtipoDocumento INTEGER,
  id_estadoTipoDocumento INTEGER,
  id_tercero_cliente INTEGER,
  fecha_fh TEXT,
  fecha_ff TEXT
);

CREATE TABLE doc_documentoComentario (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  documentoComentario TEXT,
  documentoComentario_codigo TEXT,
  comentario TEXT,
  recordar INTEGER DEFAULT 0,
  cerrada INTEGER DEFAULT 0,
  id_documento INTEGER,
  id_contacto INTEGER,
  id_tarea INTEGER,
  id_usuario INTEGER,
  id_usuarioOriginal INTEGER,
  id_documentoComentario INTEGER DEFAULT 0,
  relevante INTEGER DEFAULT 0,
  fechaRecordar_fh TEXT,
  fechaOrden TEXT
);

CREATE TABLE ort_programacion (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  desde_fh TEXT,
  hasta_fh TEXT,
  comentario TEXT,
  id_usuario INTEGER,
  id_tipoprogramacion INTEGER,
  id_documento_ot INTEGER
);

CREATE TABLE cat_catalogo (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  catalogo TEXT,
  catalogo_codigo TEXT,
  id_tipoCatalogo INTEGER
);

CREATE TABLE cat_catalogo_otro (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  costo REAL DEFAULT 0
);

CREATE TABLE cat_catalogo_bodega (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  id_catalogo INTEGER,
  id_bodega INTEGER,
  costo REAL DEFAULT 0
);

CREATE TABLE cat_versionEquipo (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  versionEquipo TEXT,
  versionEquipo_codigo TEXT,
  id_catalogo_equipo INTEGER
);

CREATE TABLE cat_versionEquipo_detalle (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  id_versionEquipo INTEGER,
  id_catalogo INTEGER,
  cantidad REAL DEFAULT 0
);

CREATE TABLE equ_falla (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  falla TEXT,
  falla_codigo TEXT,
  id_falla INTEGER DEFAULT 0,
  id_tipoFalla INTEGER,
  procedimiento TEXT
);

CREATE TABLE gas_tipoGasto (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  tipoGasto TEXT,
  tipoGasto_codigo TEXT
);

CREATE TABLE gas_gasto (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  gasto TEXT,
  gasto_codigo TEXT,
  fecha_ff TEXT,
  id_tipogasto INTEGER
);

CREATE TABLE gas_detalleGasto (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  detalleGasto TEXT,
  detalleGasto_codigo TEXT,
  fecha_ff TEXT,
  valor REAL DEFAULT 0,
  cantidad REAL DEFAULT 0,
  id_gasto INTEGER,
  id_documento_gasto INTEGER,
  id_catalogo INTEGER
);

CREATE TABLE gas_documento_ot_detalleGasto (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  id_documento_ot INTEGER,
  id_detallegasto INTEGER,
  valor REAL DEFAULT 0
);

CREATE TABLE equ_pagoAlquiler (
  id INTEGER PRIMARY KEY AUTOINCREMENT,
  uid TEXT,
  active INTEGER DEFAULT 1,
  empresa INTEGER,
  licencia TEXT,
  id_usuario_creo INTEGER,
  fechaCreacion TEXT,
  id_usuario_modifico INTEGER,
  fechaModificacion TEXT,
  pagoAlquiler TEXT,
  pagoAlquiler_codigo TEXT,
  id_documento_alquiler INTEGER,
  valorPorCobrar REAL DEFAULT 0,
  valorFacturado REAL DEFAULT 0,
  numeroFactura TEXT,
  fechaEsperadaPago_ff TEXT,
  fecha_factura_ff TEXT
);

-- ===================== Vistas: todas las columnas de la tabla + columnas unidas o con alias =====================

CREATE VIEW view_gen_zona AS SELECT t.* FROM gen_zona t;
CREATE VIEW view_seg_usuario AS
  SELECT t.*, p.paraCliente AS seg_perfil_paraCliente, p.paraProveedor AS seg_perfil_paraProveedor
  FROM seg_usuario t
  LEFT JOIN seg_perfil p ON p.id = t.id_perfil;
CREATE VIEW view_ter_estadoTercero AS SELECT t.* FROM ter_estadoTercero t;
CREATE VIEW view_ter_naturalezaTercero AS SELECT t.* FROM ter_naturalezaTercero t;
CREATE VIEW view_ter_sector AS SELECT t.* FROM ter_sector t;
CREATE VIEW view_cat_listaprecio AS SELECT t.* FROM cat_listaprecio t;
CREATE VIEW view_ter_tercero AS
  SELECT t.*, z.zona AS zona_aux, e.estadoTercero AS estadoTercero_aux, n.naturalezaTercero AS naturalezaTercero_aux
  FROM ter_tercero t
  LEFT JOIN gen_zona z ON z.id = t.id_zona
  LEFT JOIN ter_estadoTercero e ON e.id = t.id_estadoTercero
  LEFT JOIN ter_naturalezaTercero n ON n.id = t.id_naturalezaTercero;
CREATE VIEW view_ter_tercero_sector AS SELECT t.* FROM ter_tercero_sector t;
CREATE VIEW view_ter_tercero_listaprecio AS SELECT t.* FROM ter_tercero_listaprecio t;
CREATE VIEW view_ter_contacto AS
  SELECT t.*, u.usuario AS seg_usuario_usuario, u.nombre AS seg_usuario_nombre
  FROM ter_contacto t
  LEFT JOIN seg_usuario u ON u.id = t.id_usuario;
CREATE VIEW view_ter_contacto_sucursal AS SELECT t.* FROM ter_contacto_sucursal t;
CREATE VIEW view_doc_subtipoDocumento AS SELECT t.* FROM doc_subtipoDocumento t;
CREATE VIEW view_doc_documento AS
  SELECT t.*, e.estadoTipoDocumento_codigo AS estadoTipoDocumento_codigo
  FROM doc_documento t
  LEFT JOIN doc_estadoTipoDocumento e ON e.id = t.id_estadoTipoDocumento;
CREATE VIEW view_doc_documento_gasto AS SELECT v.* FROM view_doc_documento v WHERE v.id_tipodocumento = 11;
CREATE VIEW view_doc_documento_ot AS
  SELECT v.*, v.estadoTipoDocumento_codigo AS doc_documento_ot_doc_estadoTipoDocumento_estadoTipoDocumento_codigo
  FROM view_doc_documento v WHERE v.id_tipodocumento = 5;
CREATE VIEW view_doc_documento_alquiler AS SELECT v.* FROM view_doc_documento v WHERE v.id_tipodocumento = 7;
CREATE VIEW view_doc_documentoComentario AS
  SELECT t.*, uc.nombre AS seg_usuario_creo_nombre, d.fecha_fh AS doc_documento_fecha_fh, d.documento_numero AS documento_aux
  FROM doc_documentoComentario t
  LEFT JOIN seg_usuario uc ON uc.id = t.id_usuario_creo
  LEFT JOIN doc_documento d ON d.id = t.id_documento;
CREATE VIEW view_ort_programacion AS
  SELECT t.*, t.id_documento_ot AS [id_documento.ot], u.nombre AS seg_usuario_nombre, u.usuario AS seg_usuario_usuario
  FROM ort_programacion t
  LEFT JOIN seg_usuario u ON u.id = t.id_usuario;
CREATE VIEW view_cat_catalogo AS SELECT t.* FROM cat_catalogo t;
CREATE VIEW view_cat_catalogo_bodega AS SELECT t.* FROM cat_catalogo_bodega t;
CREATE VIEW view_cat_versionEquipo AS
  SELECT t.*, t.id_catalogo_equipo AS [id_catalogo.equipo], c.catalogo AS catalogo_equipo_aux
  FROM cat_versionEquipo t LEFT JOIN cat_catalogo c ON c.id = t.id_catalogo_equipo;
CREATE VIEW view_equ_falla AS SELECT t.* FROM equ_falla t;
CREATE VIEW view_gas_gasto AS SELECT t.* FROM gas_gasto t;
CREATE VIEW view_gas_detalleGasto AS
  SELECT t.*, g.gasto AS gasto_aux, c.catalogo AS catalogo_aux
  FROM gas_detalleGasto t
  LEFT JOIN gas_gasto g ON g.id = t.id_gasto
  LEFT JOIN cat_catalogo c ON c.id = t.id_catalogo;
CREATE VIEW view_gas_documento_ot_detalleGasto AS
  SELECT t.*, t.id_documento_ot AS [id_documento.ot] FROM gas_documento_ot_detalleGasto t;
CREATE VIEW view_equ_pagoAlquiler AS
  SELECT t.*, t.id_documento_alquiler AS id_alquiler, d.documento_numero AS documento_alquiler_aux
  FROM equ_pagoAlquiler t LEFT JOIN doc_documento d ON d.id = t.id_documento_alquiler;
