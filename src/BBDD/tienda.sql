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
-- Translations (Idiomas): a control's text Buscar becomes Nuevo while activo.
CREATE TABLE Idioma (Buscar VARCHAR(255), Nuevo VARCHAR(255), activo BOOLEAN);
-- The designs that the main window lists; tipo_etiqueta_HIJO names the editor that opens each one:
-- "0" normal label, "2" gondola 50, "3" gondola 40, "4" folio sheet.
CREATE TABLE codigos_barras (ID_CODIGO_BARRAS INT PRIMARY KEY, NOMBRE_CODIGO_BARRAS VARCHAR(255),
  FECHA_CREACION_ETIQUETA DATETIME NOT NULL, tipo_etiqueta_HIJO VARCHAR(10), tamano_etiqueta VARCHAR(10));
-- Print labels window (frm_imprimiretiquetas). Label printers, one tile each while imp_estado = 'a';
-- imp_tipo laser/matrix/termica/zebra, imp_n + imp_k ('200'/'203'/'300' + 'DPI'/'PPP') name the Zebra model.
CREATE TABLE imp_etiquetas (imp_id INT PRIMARY KEY, imp_nombre VARCHAR(255), imp_tipo VARCHAR(50),
  imp_n VARCHAR(10), imp_k VARCHAR(10), imp_estado VARCHAR(10));
CREATE TABLE Moneda (simbolo VARCHAR(10));
-- Label templates, read by id_etiquetas (the printer tile's imp_id). The on/off columns hold the
-- "yes" text; the mode, sizes, margins, fonts and printer sit in columns whose names are hidden strings.
CREATE TABLE ETIQUETAS (id_etiquetas INT PRIMARY KEY, NOMBRE_ETQ VARCHAR(255), CODIGO_PRODUCTO_ETQ VARCHAR(10),
  NOMBRE_PRODUCTO_ETQ VARCHAR(10), REFERENCIA_ETQ VARCHAR(10), PROVEEDOR_ETQ VARCHAR(10), PRECIO_COSTO_ETQ VARCHAR(10),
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
