#!/usr/bin/env bash
# Starts the program with what it needs from stubs/: database, printer queue, build, display.
cd "$(dirname "$0")/.." || exit 1
bash stubs/db/start.sh && bash stubs/printer.sh && dotnet build src/SK5999.vbproj -v q -nologo || exit 1
export MONO_IOMAP=all LANG=C.UTF-8
if [ -n "${DISPLAY:-}" ]; then exec mono src/bin/Debug/net48/SK5999.exe; fi
exec xvfb-run -a -s "-screen 0 1280x1024x24" mono src/bin/Debug/net48/SK5999.exe
