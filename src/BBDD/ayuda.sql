-- Help database: frmArbol reads its topics from Datos.accdb in the current folder (a file made from
-- this schema). A topic's children have IDTEMA = its IDTEXTO (top topics IDTEMA 0); VARIABLE numbers its
-- answer in textoAyudaESRespuestas, VARIABLEQ its text read aloud in varResultadoRespuestas.
CREATE TABLE tablaArbol (idVariable INT, textoDesES VARCHAR(255), IDTEMA INT, VARIABLE INT, VARIABLEQ INT,
  IDTEXTO INT, IDIDIOMA INT, CPROFUNDIDAD INT, NivelBusqueda INT);
CREATE TABLE textoAyudaESRespuestas (textoAyudaESTexto VARCHAR(255), textoAyudaESNIdRes INT);
CREATE TABLE varResultadoRespuestas (varResultadoTexto VARCHAR(255), varResultadoNIdRes INT);
