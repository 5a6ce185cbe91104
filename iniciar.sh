#!/bin/bash
# Builds and starts CodigoBarras under Mono. Creates, from src/BBDD/, the system database beside the
# program and the shop database /BBDD/<name>.mdb (name: first argument, default "tienda") when they are
# missing; type that name at the "Abra su BMC" prompt.
set -e
cd "$(dirname "$0")"
NOMBRE="${1:-tienda}"
dotnet build src -v q -nologo
B=src/bin/Debug/net48
[ -f "$B/Sistema06.mdb" ] || sqlite3 "$B/Sistema06.mdb" < src/BBDD/sistema.sql
mkdir -p /BBDD
[ -f "/BBDD/$NOMBRE.mdb" ] || sqlite3 "/BBDD/$NOMBRE.mdb" < src/BBDD/tienda.sql
MONO_IOMAP=all exec mono "$B/CodigoBarras.exe"
