#!/bin/bash
# Builds every part and runs all tests (under Mono, es-PY culture, on Xvfb) against a new
# database bancos_pruebas, served by the SQL Server stand-in on port 14330 (or $PUERTO_PRUEBAS
# and $BASE_PRUEBAS, so that two checkouts can test at once), with CUPS and its PDF printer.
set -uo pipefail
cd "$(dirname "$0")"
export LANG=es_PY.UTF-8 MONO_IOMAP=all
dotnet build Bancos.sln -nologo -v q -clp:ErrorsOnly || exit 1
puerto=${PUERTO_PRUEBAS:-14330}; base=${BASE_PRUEBAS:-bancos_pruebas}
sed -i "s/127.0.0.1,[0-9]*;Initial Catalog=[A-Za-z0-9_]*/127.0.0.1,$puerto;Initial Catalog=$base/" tests/bin/Debug/Bancos.Tests.dll.config
servidor=$(bash stubs/SqlServer/iniciar.sh "$puerto" "$base" nueva) || exit 1
trap '[ -n "$servidor" ] && kill $servidor' EXIT
bash impresora.sh || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
salida=$(mktemp)
xvfb-run -a mono "$runner" tests/bin/Debug/Bancos.Tests.dll -noshadow 2>&1 | grep -v -e 'Gtk-WARNING' -e "Using the fallback 'C' locale" | tee "$salida"
codigo=${PIPESTATUS[0]}
resumen=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$salida" | tail -1)
read -r total errores fallas omitidas <<< "$(echo "$resumen" | tr -dc '0-9 ' | tr -s ' ')"
rm -f "$salida"
[ -n "$resumen" ] || { echo "0 passed, 1 failed"; exit 1; }
echo "$((total - errores - fallas - omitidas)) passed, $((errores + fallas)) failed, $omitidas skipped"
exit $codigo
