#!/bin/sh
# Sets up and starts the site on this machine: installs what is missing, loads a fresh database
# (schema and sample data), builds, and starts mono-fastcgi-server4 behind nginx on 127.0.0.1:8080.
set -e
cd "$(dirname "$0")"
ROOT="$(pwd)"
SUDO=""
[ "$(id -u)" = 0 ] || SUDO=sudo

NEED=""
command -v mono >/dev/null || NEED="$NEED mono-devel"
command -v fastcgi-mono-server4 >/dev/null || NEED="$NEED mono-fastcgi-server4"
command -v nginx >/dev/null || NEED="$NEED nginx-light"
command -v mariadbd >/dev/null || NEED="$NEED mariadb-server"
command -v curl >/dev/null || NEED="$NEED curl"
if [ -n "$NEED" ]; then
    $SUDO apt-get update -q
    DEBIAN_FRONTEND=noninteractive $SUDO apt-get install -y -q --no-install-recommends $NEED
fi

# Database: receivepo, user receivepo (the connection string in src/web.config and tests/App.config).
$SUDO mysqladmin ping >/dev/null 2>&1 || $SUDO service mariadb start
for i in 1 2 3 4 5 6 7 8 9 10; do $SUDO mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
$SUDO mysql <<'SQL'
DROP DATABASE IF EXISTS receivepo;
CREATE DATABASE receivepo CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci;
CREATE USER IF NOT EXISTS 'receivepo'@'localhost' IDENTIFIED BY 'receivepo';
CREATE USER IF NOT EXISTS 'receivepo'@'127.0.0.1' IDENTIFIED BY 'receivepo';
GRANT ALL ON receivepo.* TO 'receivepo'@'localhost';
GRANT ALL ON receivepo.* TO 'receivepo'@'127.0.0.1';
SQL
$SUDO mysql --default-character-set=utf8mb4 receivepo < src/App_Data/schema.sql
$SUDO mysql --default-character-set=utf8mb4 receivepo < stubs/sample-data.sql

dotnet build src/App.vbproj -nologo -v q

# Servers: the page's markup is compiled on first request by stubs/vbnc; MONO_IOMAP lets the page's backslash paths be.
pkill -f fastcgi-mono-server4 2>/dev/null || true
[ -f /tmp/receivepo-nginx.pid ] && nginx -p "$ROOT/" -c stubs/nginx.conf -s stop 2>/dev/null || true
sleep 1
MONO_IOMAP=all PATH="$ROOT/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=tcp:127.0.0.1:9123 \
    > /tmp/receivepo-fastcgi.log 2>&1 &
nginx -p "$ROOT/" -c stubs/nginx.conf
for i in $(seq 1 60); do curl -s -o /dev/null http://127.0.0.1:8080/signin.axd && break; sleep 1; done

echo "The site runs. Open, signed in as staff 2 (Store Clerk), in English (LangID=2: Thai):"
echo "http://127.0.0.1:8080/signin.axd?StaffID=2&ReturnUrl=%2FInventory%2FReceiveFromPO_New.aspx%3FLangID%3D1%26StaffID%3D2%26StaffRoleID%3D2%26InvenID%3D1"
