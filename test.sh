#!/usr/bin/env bash
# Builds every project of Suite.slnx into out/ and runs every test assembly (out/*.Tests.dll)
# with xunit's console runner under mono and Xvfb. Last line: "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
# one X display (Xvfb) for the whole run, for the WinForms code under test
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" "$0" "$@"; fi
# a window manager (openbox) manages the windows as a desktop does (a form's Activated fires); on a
# display that has one already it leaves at once
openbox >/dev/null 2>&1 & wm=$!
trap 'kill "$wm" 2>/dev/null' EXIT
dotnet build Suite.slnx -nologo -v:q -clp:ErrorsOnly || { echo "build failed"; echo "0 passed, 1 failed"; exit 1; }
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0; ran=0
cd out
for dll in *.Tests.dll; do
  [ -e "$dll" ] || continue
  log=$(mktemp)
  timeout 900 mono "$runner" "$dll" -noshadow -parallel none 2>&1 | tee "$log"
  line=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" "$log" | tail -1)
  if [ -z "$line" ]; then failed=$((failed + 1)); echo "!! $dll: no summary (the runner stopped)"; continue; fi
  read -r t e f s <<<"$(echo "$line" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')"
  passed=$((passed + t - e - f - s)); failed=$((failed + e + f)); ran=$((ran + t))
  rm -f "$log"
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$ran" -gt 0 ]
