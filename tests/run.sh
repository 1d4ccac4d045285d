#!/usr/bin/env bash
# Baut das Programm, die Stand-ins und die Tests und führt alle Tests unter Mono und Xvfb aus.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/SolsaLin.Tests.vbproj -nologo -v q
Ablage=$(mktemp -d)
export LANG=de_DE.UTF-8 MONO_IOMAP=all HOME="$Ablage" MONO_REGISTRY_PATH="$Ablage/registry"
export OUTLOOK_STANDIN="$Ablage/outlook.xml" http_proxy=http://127.0.0.1:8765/
set +e
xvfb-run -a -s "-screen 0 1024x768x24" mono tests/bin/Debug/net48/xunit.console.exe tests/bin/Debug/net48/SolsaLin.Tests.dll -noshadow -verbose | tee "$Ablage/tests.log"
rc=${PIPESTATUS[0]}
# Schlusszeile "N passed, N failed" aus der Zusammenfassung des Runners
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$Ablage/tests.log" | tail -1 |
  while read -r t e f s; do echo "tests: $((t - f - s)) passed, $((f + e)) failed, $s skipped"; done
exit $rc
