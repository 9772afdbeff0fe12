#!/bin/bash
# Starts Vallevo's main window under Mono (build first if needed), with the printer stand-in and
# Debian's xchm as the help viewer.
cd "$(dirname "$0")"
dpkg -s xchm >/dev/null 2>&1 || { apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq xchm locales >/dev/null; }
# The viewer stops on a message box when the French locale is missing.
locale -a | grep -qx fr_FR.utf8 || localedef -i fr_FR -f UTF-8 fr_FR.UTF-8
[ -f src/bin/Debug/net48/Vallevo.exe ] || dotnet build src/Vallevo.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
bash tests/printer.sh
cd src/bin/Debug/net48
LANG=fr_FR.UTF-8 MONO_IOMAP=all MONO_HELP_VIEWER=xchm exec mono Vallevo.exe "$@"
