#!/usr/bin/env bash
# Vuelve a crear la base samm con el esquema y los datos de demostración (MariaDB ya arrancada).
set -euo pipefail
raiz=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
sql() { mariadb --socket="$raiz/.run/mariadb.sock" -uroot --default-character-set=utf8mb4 "$@"; }
sql <<SQL
DROP DATABASE IF EXISTS samm;
CREATE DATABASE samm CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'samm'@'127.0.0.1' IDENTIFIED BY 'samm';
CREATE USER IF NOT EXISTS 'samm'@'localhost' IDENTIFIED BY 'samm';
GRANT ALL ON samm.* TO 'samm'@'127.0.0.1';
GRANT ALL ON samm.* TO 'samm'@'localhost';
SQL
sql samm < "$raiz/db/schema.sql"
sql samm < "$raiz/db/demo.sql"
