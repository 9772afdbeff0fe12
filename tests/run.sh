#!/bin/bash
# Installs what is missing (Debian and NuGet packages, the CUPS printer stand-in), builds the
# program and its tests, runs them with Mono under a private Xvfb, and prints "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
root=$(pwd)

need=""
for p in mono-complete xvfb xauth xdotool imagemagick cups printer-driver-cups-pdf fonts-dejavu-core fp-utils locales; do
    dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null || exit 1
fi
# The program runs under LANG=fr_FR.UTF-8, as start.sh sets it up.
locale -a | grep -qx fr_FR.utf8 || localedef -i fr_FR -f UTF-8 fr_FR.UTF-8
bash tests/printer.sh

dotnet build tests/Vallevo.Tests.vbproj -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }

disp=${VALLEVO_DISPLAY:-97}
log=$(mktemp)
Xvfb :$disp -screen 0 1400x900x24 -nolisten tcp >/dev/null 2>&1 &
xvfb=$!
sleep 2
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)/xunit.console.exe
cd tests/bin/Debug/net48
HOME=$(mktemp -d) DISPLAY=:$disp LANG=fr_FR.UTF-8 MONO_IOMAP=all timeout 1800 mono "$runner" Vallevo.Tests.dll -noshadow -noappdomain -nologo 2>&1 | tee $log | grep -v '^  at \|^$'
cd "$root"
kill $xvfb 2>/dev/null

line=$(grep -E 'Total: [0-9]+' $log | tail -1)
total=$(echo "$line" | grep -oP 'Total: \K\d+')
errors=$(echo "$line" | grep -oP 'Errors: \K\d+')
failed=$(echo "$line" | grep -oP 'Failed: \K\d+')
skipped=$(echo "$line" | grep -oP 'Skipped: \K\d+')
if [ -z "$total" ]; then
    echo "0 passed, 1 failed"
    exit 1
fi
failed=$((failed + errors))
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$total" -gt 0 ]
