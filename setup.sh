#!/bin/bash
# Installs and starts what the build, the program and the tests need, on Debian 12 as root.
# Safe to run again: it only installs, creates or starts what is missing.
set -euo pipefail
cd "$(dirname "$0")"

# Debian packages: Mono (Windows Forms, System.Drawing, Microsoft.VisualBasic), a virtual display, CUPS with a PDF printer
missing=""
for p in mono-complete xvfb xauth cups printer-driver-cups-pdf; do
    dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
done
if [ -n "$missing" ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi

# PostgreSQL 15 on loopback, with the program's database (settings in src/MiteRio.ini)
pg_lsclusters -h | grep -q '^15 *main' || pg_createcluster 15 main
pg_lsclusters -h | grep -q '^15 *main .*online' || pg_ctlcluster 15 main start
for i in $(seq 30); do pg_isready -q -h localhost && break; sleep 1; done
psql_pg() { su postgres -c "psql -v ON_ERROR_STOP=1 -qtAc \"$1\""; }
[ "$(psql_pg "SELECT 1 FROM pg_roles WHERE rolname = 'miterio'")" = "1" ] ||
    psql_pg "CREATE ROLE miterio LOGIN PASSWORD 'miterio'"
[ "$(psql_pg "SELECT 1 FROM pg_database WHERE datname = 'miterio'")" = "1" ] ||
    psql_pg "CREATE DATABASE miterio OWNER miterio ENCODING 'UTF8' TEMPLATE template0"
PGPASSWORD=miterio psql -v ON_ERROR_STOP=1 -q -h localhost -U miterio -d miterio \
    -f src/Schema.sql -f stubs/isnull.sql

# CUPS with the cups-pdf queue "PDF" as the default printer (output in ~/PDF), and a second queue "PDF2"
# that the tests choose in place of the default
pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
for i in $(seq 30); do lpstat -r >/dev/null 2>&1 && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
lpstat -p PDF2 >/dev/null 2>&1 || lpadmin -p PDF2 -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
lpadmin -d PDF
lpoptions -d PDF >/dev/null
echo "setup: done"
