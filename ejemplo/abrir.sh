#!/bin/bash
# Builds the caller's example and shows one window of the program through its Instance:
#   ejemplo/abrir.sh frmMenuAyuda|frmArbol|frmAsistente|frmImprimirProductos [name] [product code]
# Creates, from src/BBDD/, the shop database /BBDD/<name>.mdb (default "tienda") and the help database
# Datos.accdb in the current folder when they are missing.
set -e
E="$(cd "$(dirname "$0")" && pwd)"
NOMBRE="${2:-tienda}"
dotnet build "$E" -v q -nologo
mkdir -p /BBDD
[ -f "/BBDD/$NOMBRE.mdb" ] || sqlite3 "/BBDD/$NOMBRE.mdb" < "$E/../src/BBDD/tienda.sql"
[ -f Datos.accdb ] || sqlite3 Datos.accdb < "$E/../src/BBDD/ayuda.sql"
MONO_IOMAP=all exec mono "$E/bin/Debug/net48/Ejemplo.exe" "$1" "$NOMBRE" "$3"
