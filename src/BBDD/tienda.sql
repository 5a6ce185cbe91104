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
-- Help topics of frmArbol, which reads them from Datos.accdb in the current folder (a file made from
-- this schema). A topic's children have IDTEMA = its IDTEXTO (top topics IDTEMA 0); VARIABLE numbers its
-- answer in textoAyudaESRespuestas, VARIABLEQ its text read aloud in varResultadoRespuestas.
CREATE TABLE tablaArbol (idVariable INT, textoDesES VARCHAR(255), IDTEMA INT, VARIABLE INT, VARIABLEQ INT,
  IDTEXTO INT, IDIDIOMA INT, CPROFUNDIDAD INT, NivelBusqueda INT);
CREATE TABLE textoAyudaESRespuestas (textoAyudaESTexto VARCHAR(255), textoAyudaESNIdRes INT);
CREATE TABLE varResultadoRespuestas (varResultadoTexto VARCHAR(255), varResultadoNIdRes INT);
