#!/usr/bin/env bash
# Instala lo que falte, compila y arranca MariaDB (con el esquema y los datos de demostración),
# fastcgi-mono-server4 y nginx en 127.0.0.1:8080. Se incluye desde iniciar.sh y probar.sh.
set -euo pipefail
raiz=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
run="$raiz/.run"
mkdir -p "$run"

faltan=""
for p in mono-complete mono-fastcgi-server4 nginx-light mariadb-server curl; do
  dpkg -s "$p" >/dev/null 2>&1 || faltan="$faltan $p"
done
if [ -n "$faltan" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $faltan >/dev/null
fi

dotnet build "$raiz/src/sammcomponentes.vbproj" -nologo -v q
dotnet build "$raiz/stubs/ApiSamm/ApiSamm.vbproj" -nologo -v q

s_detener() {
  for f in nginx fastcgi mariadb apisamm; do
    [ -f "$run/$f.pid" ] && kill "$(cat "$run/$f.pid")" 2>/dev/null || true
    rm -f "$run/$f.pid"
  done
  sleep 1
}
s_detener

# MariaDB: datos propios bajo .run, nombres de tabla sin distinción de mayúsculas.
if [ ! -d "$run/mariadb/mysql" ]; then
  mariadb-install-db --no-defaults --datadir="$run/mariadb" --auth-root-authentication-method=normal \
    --lower-case-table-names=1 >/dev/null
fi
mariadbd --no-defaults --datadir="$run/mariadb" --socket="$run/mariadb.sock" --port=3306 \
  --bind-address=127.0.0.1 --user=root --lower-case-table-names=1 --character-set-server=utf8mb4 \
  --collation-server=utf8mb4_general_ci --pid-file="$run/mariadb.pid" --log-error="$run/mariadb.log" &
for i in $(seq 60); do mariadb --socket="$run/mariadb.sock" -uroot -e "select 1" >/dev/null 2>&1 && break; sleep 1; done
bash "$raiz/scripts/recargar_bd.sh"

# ASP.NET en Mono, con el sustituto de vbnc primero en el PATH.
mkdir -p "$raiz/src/plantillas/temp"
PATH="$raiz/stubs:$PATH" MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$raiz/src" \
  /socket=tcp:127.0.0.1:9000 > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"

# Sustituto de la API web de la aplicación, en la dirección urlApiSAMM del web.config.
mono "$raiz/stubs/ApiSamm/bin/Debug/net48/ApiSamm.exe" "$raiz/src/web.config" > "$run/apisamm.log" 2>&1 &
echo $! > "$run/apisamm.pid"

cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $run/tmp_body;
  fastcgi_temp_path $run/tmp_fastcgi;
  proxy_temp_path $run/tmp_proxy;
  uwsgi_temp_path $run/tmp_uwsgi;
  scgi_temp_path $run/tmp_scgi;
  client_max_body_size 20m;
  charset utf-8;
  server {
    listen 127.0.0.1:8080;
    location / {
      root $raiz/src;
      index index.html;
      fastcgi_pass 127.0.0.1:9000;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
nginx -c "$run/nginx.conf" &
for i in $(seq 30); do curl -s -o /dev/null http://127.0.0.1:8080/ && break; sleep 1; done
# La primera petición compila el marcado: se hace aquí y no en medio de las pruebas.
curl -s -o /dev/null --max-time 600 "http://127.0.0.1:8080/forms/cnt/cnt_contrato.aspx?id=1" || true
