#!/bin/bash
# Starts the program on this machine: MariaDB (db/mariadb.sh, loading db/ into a fresh database),
# Xvfb when there is no display, then the program under Mono with MONO_IOMAP=all, from a working
# folder that holds C:/windows/temp, with the xdg-open stand-in (stubs/) on PATH.
set -eo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
command -v mono >/dev/null || { apt-get update -qq; DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb >/dev/null; }
"$ROOT/db/mariadb.sh"
# Print previews and printing need a printer: a private CUPS whose PDF queue writes /tmp/wa1-cups/pdf.
CUPS_ENV=$("$ROOT/print/cups.sh")
eval "$CUPS_ENV"
SOCK=${WA1_MARIADB_DIR:-/tmp/wa1-mariadb}/mariadb.sock
# Users to log in with, only while the users table is empty (the README names them).
if [ "$(mariadb --socket="$SOCK" -uroot -N -e 'SELECT COUNT(*) FROM XX_ForeCash.AA_Utenti')" = "0" ]; then
  mariadb --socket="$SOCK" -uroot XX_ForeCash < "$ROOT/db/users.sql"
fi
dotnet build "$ROOT/src/WindowsApplication1.vbproj" -nologo -v q
if [ -z "$DISPLAY" ]; then
  Xvfb :98 -screen 0 1600x1200x24 -nolisten tcp >/dev/null 2>&1 &
  export DISPLAY=:98
  sleep 2
fi
WORK="$ROOT/run"
mkdir -p "$WORK/C:/windows/temp"
cd "$WORK"
export LANG=it_IT.UTF-8 LC_ALL=it_IT.UTF-8 MONO_IOMAP=all PATH="$ROOT/stubs/xdg-open:$PATH"
exec mono "$ROOT/src/bin/Debug/net48/SyvoNor.exe" "$@"
