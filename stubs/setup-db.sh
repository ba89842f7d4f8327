#!/usr/bin/env bash
# Starts the local MariaDB server and creates the database and user that the program and
# the tests use (database obraria, user obraria, password obraria).
set -euo pipefail
service mariadb start > /dev/null
mysql -e "CREATE DATABASE IF NOT EXISTS obraria;
  CREATE USER IF NOT EXISTS 'obraria'@'localhost' IDENTIFIED BY 'obraria';
  CREATE USER IF NOT EXISTS 'obraria'@'127.0.0.1' IDENTIFIED BY 'obraria';
  GRANT ALL ON obraria.* TO 'obraria'@'localhost';
  GRANT ALL ON obraria.* TO 'obraria'@'127.0.0.1';"
# The program's tables.
mysql obraria < "$(dirname "$0")/../Test/src/Database.sql"
