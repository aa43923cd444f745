#!/usr/bin/env bash
# Installs what the tests need (as root, Debian), starts the stand-ins, builds and runs the tests.
# The tests use the program's own database folder; they run in a private mount namespace where that
# folder is a fresh empty one, so a real database on this machine is never touched.
set -euo pipefail
export PATH="$PATH:/usr/sbin:/sbin"
cd "$(dirname "$0")/.."
root=$PWD

if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v mariadbd >/dev/null || ! command -v cupsd >/dev/null || ! fc-list | grep -q Symbola; then
  export DEBIAN_FRONTEND=noninteractive
  apt-get update -q
  apt-get install -y -q mono-complete xvfb xauth mariadb-server cups printer-driver-cups-pdf poppler-utils fonts-symbola
fi

# Cloud database stand-in: MariaDB on 127.0.0.1:3306, database evnofen_cloud, user evnofen/evnofen.
bash "$root/stubs/cloud-db.sh"

# Printer stand-in: CUPS with a PDF queue that is the default printer (PDFs land in ~/PDF).
pgrep -x cupsd >/dev/null || cupsd
for _ in $(seq 20); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd
lpadmin -d PDF

dotnet build "$root/tests/EvnoFen.Tests.vbproj" -nologo -v q
data=$(mktemp -d)
dbdir=/usr/share/ZalriVel
mkdir -p "$dbdir"
unshare -m bash -c "mount --bind '$data' '$dbdir' && MONO_IOMAP=all xvfb-run -a dotnet test '$root/tests/EvnoFen.Tests.vbproj' --no-build -nologo"
