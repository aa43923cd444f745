#!/usr/bin/env bash
# Stand-in for the cloud MySQL host: Debian's MariaDB on 127.0.0.1:3306, database evnofen_cloud,
# user evnofen / password evnofen (a licence's Cloud* settings point there). Starts it once.
set -euo pipefail
dir=${EVNOFEN_CLOUD_DIR:-/var/tmp/evnofen-cloud}
if mariadb -h127.0.0.1 -P3306 -uevnofen -pevnofen -e 'SELECT 1' evnofen_cloud >/dev/null 2>&1; then exit 0; fi
[ -d "$dir/mysql" ] || mariadb-install-db --user=root --datadir="$dir" >/dev/null
(mariadbd --user=root --datadir="$dir" --socket="$dir/sock" --port=3306 --bind-address=127.0.0.1 >"$dir.log" 2>&1 &)
for _ in $(seq 60); do mariadb --socket="$dir/sock" -uroot -e 'SELECT 1' >/dev/null 2>&1 && break; sleep 0.5; done
mariadb --socket="$dir/sock" -uroot <<'SQL'
CREATE DATABASE IF NOT EXISTS evnofen_cloud CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci;
CREATE USER IF NOT EXISTS 'evnofen'@'127.0.0.1' IDENTIFIED BY 'evnofen';
CREATE USER IF NOT EXISTS 'evnofen'@'localhost' IDENTIFIED BY 'evnofen';
GRANT ALL ON evnofen_cloud.* TO 'evnofen'@'127.0.0.1';
GRANT ALL ON evnofen_cloud.* TO 'evnofen'@'localhost';
SQL
