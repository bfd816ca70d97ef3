#!/usr/bin/env bash
# Compila, arranca los servicios con los datos de demostración y corre las pruebas.
set -euo pipefail
source "$(dirname "${BASH_SOURCE[0]}")/servicios.sh"
trap s_detener EXIT
dotnet test "$raiz/tests/tests.vbproj" -nologo
