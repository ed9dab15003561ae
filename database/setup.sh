#!/usr/bin/env bash
# Starts MariaDB on this machine, creates the project's database and user, and loads the schema and seed rows.
set -euo pipefail
cd "$(dirname "$0")"
# MySql.Data (the EF6 provider's connector) reads every collation id, which MariaDB leaves NULL for some.
mode="UTF8_IS_UTF8MB3,NO_NULL_COLLATION_IDS"
printf '[mariadbd]\nold_mode=%s\n' "$mode" > /etc/mysql/mariadb.conf.d/90-backend.cnf
service mariadb start >/dev/null || (mysqld_safe >/dev/null 2>&1 &)
for _ in $(seq 1 30); do mariadb -e "SELECT 1" >/dev/null 2>&1 && break; sleep 1; done
mariadb <<SQL
SET GLOBAL old_mode = '$mode';
CREATE DATABASE IF NOT EXISTS backend CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci;
CREATE USER IF NOT EXISTS 'backend'@'localhost' IDENTIFIED BY 'backend';
CREATE USER IF NOT EXISTS 'backend'@'127.0.0.1' IDENTIFIED BY 'backend';
GRANT ALL PRIVILEGES ON backend.* TO 'backend'@'localhost';
GRANT ALL PRIVILEGES ON backend.* TO 'backend'@'127.0.0.1';
-- MySql.Data derives a procedure's parameters from its body, which MariaDB shows for procedures that
-- another user (root, here) created only to a user who may read mysql.proc.
GRANT SELECT ON mysql.proc TO 'backend'@'localhost';
GRANT SELECT ON mysql.proc TO 'backend'@'127.0.0.1';
FLUSH PRIVILEGES;
SQL
for f in *.sql; do
  mariadb backend < "$f"
done
for f in ../stubs/erp/*.sql; do mariadb backend < "$f"; done
