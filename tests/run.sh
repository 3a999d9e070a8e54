#!/bin/bash
# Builds the program, the stand-ins and the tests, then runs every test under Mono.
# Needs MariaDB (db/mariadb.sh) and a display (Xvfb): .ci/run starts both.
set -eo pipefail
ROOT=$(cd "$(dirname "$0")/.." && pwd)
dotnet build "$ROOT/tests/Tests.vbproj" -nologo -v q
OUT="$ROOT/tests/bin/Debug/net48"
RUNNER=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472 | head -1)
# The program writes its PDFs to C:\windows\temp, which MONO_IOMAP puts below the working folder
# (xunit works in the folder of the tests).
mkdir -p "$OUT/C:/windows/temp"
cd "$OUT"
export LANG=it_IT.UTF-8 LC_ALL=it_IT.UTF-8 MONO_IOMAP=all PATH="$ROOT/stubs/xdg-open:$PATH"
# The print previews and printing need a printer: a private CUPS with a PDF queue.
CUPS_ENV=$("$ROOT/print/cups.sh")
eval "$CUPS_ENV"
mono "$RUNNER/xunit.console.exe" "$OUT/Tests.dll" -noshadow -parallel none "$@"
