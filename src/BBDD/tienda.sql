-- Shop database (\BBDD\<name>.mdb): the tables and columns that the program reads and writes.
-- Colours of the forms (Colorear): values are "R" & Chr(227) & "G" & Chr(227) & "B".
CREATE TABLE colores (codigo INT, disco VARCHAR(255), indicecol INT,
  color VARCHAR(50), colorKm VARCHAR(50), colorPunto VARCHAR(50), colordatos VARCHAR(50), combocabecera VARCHAR(50),
  colorcelda VARCHAR(50), colorpestaña VARCHAR(50), colorConectividad VARCHAR(50), colorConmutadores VARCHAR(50),
  colorseccionamiento VARCHAR(50), FontSize VARCHAR(50), fontStyle VARCHAR(50), colorRamificaciones VARCHAR(50),
  fondhistoria VARCHAR(50), fondodatos VARCHAR(50), fondocabecera VARCHAR(50), botonesdatos VARCHAR(50),
  marcoBotones VARCHAR(50), fuente VARCHAR(50), colorZ1 VARCHAR(50), ColorZ2 VARCHAR(50), ColorZ3 VARCHAR(50),
  ColorZ4 VARCHAR(50), colorBarras VARCHAR(50), colorFoco VARCHAR(50), colorResalto VARCHAR(50),
  colorlletreroBoton VARCHAR(50), colorCabeceraGrid VARCHAR(50), colorFondoGrid VARCHAR(50),
  colorFondoLista VARCHAR(50), colorLetraPanel VARCHAR(50), campo3 VARCHAR(50), campo4 VARCHAR(50));
CREATE TABLE colores_formularios_nula (controlform VARCHAR(255), codigoform VARCHAR(255), proceso VARCHAR(255), disco VARCHAR(255));
CREATE TABLE usu_no_modificar (usuario VARCHAR(255), nombreform VARCHAR(255), proceso VARCHAR(255), disco VARCHAR(255));
-- Logo of a form's picture box PbLogo (Colorear): a file name under BD_SIGIN beside the program.
CREATE TABLE registrador (logo1 VARCHAR(255), logo2 VARCHAR(255));
-- Incidents that ConexionBD records (GenerarIncidencia, GuardarIncidenciaModificacionEliminacion): Tipo and
-- TIMEINCID the date and time, CODIGO1 the incident's code, DETALLE2 the table, DETALLE3 the condition,
-- CODIGO5 the author. A change: CAMPOn a field, DETALLEn_ANTERIOR/_NUEVO its old and new value. A saved
-- change or deletion: DETALLE1_ANTERIOR its number for the code and condition, DETALLE2_ANTERIOR/_NUEVO the values.
CREATE TABLE INCIDENCIAS (Tipo VARCHAR(20), TIMEINCID VARCHAR(20), CODIGO1 VARCHAR(50), DETALLE2 VARCHAR(255),
  DETALLE3 VARCHAR(255), CAMPO1 VARCHAR(255), DETALLE1_ANTERIOR VARCHAR(255), DETALLE1_NUEVO VARCHAR(255),
  CAMPO2 VARCHAR(255), DETALLE2_ANTERIOR VARCHAR(255), DETALLE2_NUEVO VARCHAR(255), CAMPO3 VARCHAR(255),
  DETALLE3_ANTERIOR VARCHAR(255), DETALLE3_NUEVO VARCHAR(255), TEXTO_LIBRE VARCHAR(255), CODIGO5 INT);
-- Translations (Idiomas): a control's text Buscar becomes Nuevo while activo.
CREATE TABLE Idioma (Buscar VARCHAR(255), Nuevo VARCHAR(255), activo BOOLEAN);
-- The designs that the main window lists; tipo_etiqueta_HIJO names the editor that opens each one:
-- "0" normal label, "2" gondola 50, "3" gondola 40, "4" folio sheet.
CREATE TABLE codigos_barras (ID_CODIGO_BARRAS INT PRIMARY KEY, NOMBRE_CODIGO_BARRAS VARCHAR(255),
  FECHA_CREACION_ETIQUETA DATETIME NOT NULL, tipo_etiqueta_HIJO VARCHAR(10), tamano_etiqueta VARCHAR(10));
-- Gondola designs (frmDiseñoGondola): switches are "1"/"0"; BUNDADORA "SI" for gondola 40.
CREATE TABLE CODIGOS_ETIQUETAS (IDETIQUETA INT PRIMARY KEY, BD VARCHAR(255), NOMBREETIQUETA VARCHAR(255),
  NOMBRELARGO VARCHAR(1), CortaLinea VARCHAR(1), NOMBRELARGONEGRITA VARCHAR(1), NOMBRELARGOCENTRADO VARCHAR(1),
  NOMBRECORTO VARCHAR(1), NOMBRECORTONEGRITA VARCHAR(1), NOMBRECORTOCENTRADO VARCHAR(1), EAN128 VARCHAR(1),
  CODIGOCUSTOM VARCHAR(1), IMPRESORATICKETS VARCHAR(1), PVP VARCHAR(1), PVPNEGRITA VARCHAR(1), PVPCENTRADO VARCHAR(1),
  CODIGOBARRAS VARCHAR(1), CODIGOALEMBALAJENEGRITA VARCHAR(1), CODIGOALEMBALAJECENTRADO VARCHAR(1),
  MODULARALTURACOD VARCHAR(1), TIPOMODULARALTURACOD VARCHAR(1), DispositivoPorDefecto VARCHAR(1), POSICIONCOD VARCHAR(1),
  DistanciaEtiquetas DOUBLE, NumeridasXLinea VARCHAR(1), CODIGOETIQUETAALIADO VARCHAR(1), NUMEROCOPIAS INT,
  ALTURAL VARCHAR(10), ALTURAN VARCHAR(10), ALTURAL2 VARCHAR(10), ALTURAN2 VARCHAR(10), IMPRESORADOS VARCHAR(255),
  FECHA DATETIME, BUNDADORA VARCHAR(2));
-- Folio sheet designs (frmDiseñoFolio), one row each; its id is also the design's ID_CODIGO_BARRAS.
-- The col_s_ on/off columns hold '1' (on) or '0'; sizes and margins a-f are in mm.
CREATE TABLE Tbl_Posiciones_Impresion_Etiqueta (col_n_id_posicion_etiqueta INT PRIMARY KEY, col_s_nombre VARCHAR(255),
  col_s_visible_nombre VARCHAR(10), col_s_negrita_nombre VARCHAR(10), col_s_centrado_nombre VARCHAR(10),
  col_s_visible_talla VARCHAR(10), col_s_negrita_talla VARCHAR(10), col_s_centrado_talla VARCHAR(10),
  col_s_visible_color VARCHAR(10), col_s_negrita_color VARCHAR(10), col_s_centrado_color VARCHAR(10),
  col_s_visible_pvp VARCHAR(10), col_s_negrita_pvp VARCHAR(10), col_s_centrado_pvp VARCHAR(10),
  col_s_visible_codigo_barras VARCHAR(10), col_s_negrita_codigobarras VARCHAR(10), col_s_centrado_codigobarras VARCHAR(10),
  col_n_posicion_nombre_a INT, col_n_posicion_nombre_b INT, col_n_posicion_nombre_c INT, col_n_posicion_nombre_d INT,
  col_n_posicion_nombre_e INT, col_n_posicion_nombre_f INT, col_n_numero_etiq_x_fila INT, col_n_numero_etiq_x_columna INT,
  col_n_alto_etiq_mm INT, col_n_ancho_etiq_mm INT, col_n_alto_papel_mm INT, col_n_ancho_papel_mm INT,
  col_s_impresora VARCHAR(255), col_s_plantilla VARCHAR(255), col_d_fecha_validacion DATETIME,
  col_alta_baja_incluye_etiqueta INT, col_n_pred INT);
-- Print labels window (frm_imprimiretiquetas). Label printers, one tile each while imp_estado = 'a';
-- imp_tipo laser/matrix/termica/zebra, imp_n + imp_k ('200'/'203'/'300' + 'DPI'/'PPP') name the Zebra model.
CREATE TABLE imp_etiquetas (imp_id INT PRIMARY KEY, imp_nombre VARCHAR(255), imp_tipo VARCHAR(50),
  imp_n VARCHAR(10), imp_k VARCHAR(10), imp_estado VARCHAR(10));
CREATE TABLE Moneda (simbolo VARCHAR(10));
-- Label templates, read by id_etiquetas (the printer tile's imp_id). The on/off columns hold the
-- "yes" text; the mode, sizes, margins, fonts and printer sit in columns whose names are hidden strings.
CREATE TABLE ETIQUETAS (id_etiquetas INT PRIMARY KEY, NOMBRE_ETQ VARCHAR(255), CODIGO_PRODUCTO_ETQ VARCHAR(10),
  NOMBRE_PRODUCTO_ETQ VARCHAR(10), PVP_ETQ VARCHAR(10), REFERENCIA_ETQ VARCHAR(10), PROVEEDOR_ETQ VARCHAR(10), PRECIO_COSTO_ETQ VARCHAR(10),
  FECHA_ADQUISICION_ETQ VARCHAR(10), DESCUENTO_PVP_ETQ VARCHAR(10), DESCUENTO_PVP_ETQ_2 VARCHAR(10),
  MARCA_PRODUCTO_ETQ VARCHAR(10), CODIGO_BARRAS_ETQ VARCHAR(10), PRECIO_TARIFA_1 VARCHAR(10), PRECIO_TARIFA_2 VARCHAR(10));
-- Products listed when a search box is empty (active: product_activador and product_cant_palas 'a').
CREATE TABLE products (product_id INT PRIMARY KEY, product_name2 VARCHAR(255), product_codigo_barras VARCHAR(50),
  product_precio_comercial DOUBLE, product_activador VARCHAR(10), product_cant_palas VARCHAR(10), product_activo VARCHAR(10));
-- Search by code: size/colour variants and products, matched on SKU, CodigoBarra or CodigoBarra_Presentacion.
CREATE TABLE Talla_color_productos (IDTallaColor INT PRIMARY KEY, Descripcion VARCHAR(255), SKU VARCHAR(50),
  CodigoBarra VARCHAR(50), CodigoBarra_Presentacion VARCHAR(50), Stock INT);
CREATE TABLE Producto (IDProducto INT PRIMARY KEY, IDTallaColor INT, Activo INT, Descripcioncategoria VARCHAR(255),
  Descripcion VARCHAR(255), Categoria VARCHAR(50), Caracteristicas VARCHAR(255), Condicion VARCHAR(255), Precio DOUBLE,
  SKU VARCHAR(50), CodigoBarra VARCHAR(50), CodigoBarra_Presentacion VARCHAR(50), Stock INT);
-- Search by name; a kit's items have id_producto = the kit's codigo.
CREATE TABLE productos (codigo INT PRIMARY KEY, descripcion VARCHAR(255), precio DOUBLE, cantidad VARCHAR(50),
  producto_kit VARCHAR(50), id_producto INT, codigo_barras VARCHAR(50), mca VARCHAR(255), material VARCHAR(255),
  navegacion VARCHAR(255));
