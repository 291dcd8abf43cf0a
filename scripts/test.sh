#!/bin/bash
# Compila y ejecuta las pruebas (xunit en Mono, bajo Xvfb) contra la MariaDB y el slapd locales.
set -e
cd "$(dirname "$0")/.."
bash scripts/services.sh
dotnet build tests/Tests.vbproj -v q -nologo
paquetes=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
export MONO_IOMAP=all
# El programa espera la configuración regional española (fechas d/M/aaaa, coma decimal).
export LANG=es_ES.UTF-8
xvfb-run -a mono "$paquetes/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe" tests/bin/Debug/net48/Tests.dll -parallel none "$@"
