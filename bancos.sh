#!/bin/bash
# Starts the program: PostgreSQL and the SQL Server stand-in (database bancos, port 1433) and
# CUPS with its PDF printer when they are not running, then Bancos.exe under Mono in Paraguay's
# culture, on the display there is (or on Xvfb). Build first with: dotnet build Bancos.sln
cd "$(dirname "$0")"
export LANG=es_PY.UTF-8 MONO_IOMAP=all
bash stubs/SqlServer/iniciar.sh 1433 bancos > /dev/null || exit 1
bash impresora.sh || exit 1
programa=Bancos/src/bin/Debug/Bancos.exe
if [ -n "${DISPLAY:-}" ]; then
    exec mono "$programa"
fi
exec xvfb-run -a mono "$programa"
