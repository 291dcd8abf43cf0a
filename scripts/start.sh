#!/bin/bash
# Arranca el programa: servicios, compilación y ejecución con Mono (en Xvfb si no hay pantalla).
set -e
cd "$(dirname "$0")/.."
bash scripts/services.sh
dotnet build src/ControlDeHoras.vbproj -c Release -v q -nologo
cd src/bin/Release/net48
export MONO_IOMAP=all
# El programa espera la configuración regional española (fechas d/M/aaaa, coma decimal).
export LANG=es_ES.UTF-8
if [ -n "$DISPLAY" ]; then
    exec mono ControlDeHoras.exe
else
    exec xvfb-run -a mono ControlDeHoras.exe
fi
