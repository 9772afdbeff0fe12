#!/bin/bash
# Starts Vallevo's main window under Mono (build first if needed), with the printer stand-in.
cd "$(dirname "$0")"
[ -f src/bin/Debug/net48/Vallevo.exe ] || dotnet build src/Vallevo.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
bash tests/printer.sh
cd src/bin/Debug/net48
LANG=fr_FR.UTF-8 MONO_IOMAP=all exec mono Vallevo.exe "$@"
