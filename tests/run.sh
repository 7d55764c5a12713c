#!/usr/bin/env bash
# Builds everything and runs every test assembly under Mono with xunit's console runner, in a
# virtual display when there is none. Last line: "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build Sync2PST.slnx -nologo -v q || exit 1
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
log=$(mktemp)
# The tests keep their settings, database and log in a folder of their own.
export XDG_CONFIG_HOME=$(mktemp -d)
# Mono keeps its own per-user files (the file dialog's last folder) in the home folder: a fresh one.
mono_home=$(mktemp -d)
status=0
for dll in tests/CSharpTests/bin/Debug/CSharpTests.dll tests/VBTests/bin/Debug/VBTests.dll; do
  [ -f "$dll" ] || continue
  if [ -n "${DISPLAY:-}" ]; then HOME="$mono_home" mono "$runner" "$dll" -noshadow 2>&1 | tee -a "$log"
  else HOME="$mono_home" xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$dll" -noshadow 2>&1 | tee -a "$log"; fi
  [ "${PIPESTATUS[0]}" -eq 0 ] || status=1
done
awk '/Total: [0-9]+/ { for (i = 1; i <= NF; i++) { v = $(i + 1); gsub(",", "", v)
    if ($i == "Total:") t += v; if ($i == "Failed:") f += v; if ($i == "Errors:") f += v; if ($i == "Skipped:") s += v } }
  END { printf "%d passed, %d failed\n", t - f - s, f }' "$log"
rm -f "$log"
exit $status
