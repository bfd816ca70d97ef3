#!/usr/bin/env bash
# Arranca la aplicación con los datos de demostración en http://127.0.0.1:8080/ (Ctrl+C la detiene).
set -euo pipefail
source "$(dirname "${BASH_SOURCE[0]}")/servicios.sh"
trap s_detener EXIT
echo "Contrato de demostración: http://127.0.0.1:8080/forms/cnt/cnt_contrato.aspx?id=1"
wait
