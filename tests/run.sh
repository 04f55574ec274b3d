#!/usr/bin/env bash
# Runs every test assembly in out/tests/ with the xunit console runner under Mono, inside Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
export MONO_IOMAP=all
# A registry of this run's own (the code reads and writes HKLM\SOFTWARE\SolriTia\PR-MMM).
export MONO_REGISTRY_PATH="$(mktemp -d)"
# One runner process per assembly: Mono crashes when a WinForms test assembly shares the runner
# process with another test assembly (each gets its own AppDomain there).
status=0
for dll in out/tests/*.Tests.dll; do
  # A test left hanging by a dialog fails the run after 15 minutes instead of holding it.
  timeout -k 30 900 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none || status=1
done
exit $status
