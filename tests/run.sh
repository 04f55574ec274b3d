#!/usr/bin/env bash
# Runs every test assembly in out/tests/ with the xunit console runner under Mono, inside Xvfb: one runner process per
# assembly, since under Mono a second test assembly from the same folder in one runner process crashes it.
set -uo pipefail
cd "$(dirname "$0")/.."
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
export MONO_IOMAP=all
status=0
for tests in out/tests/*.Tests.dll; do
  xvfb-run -a mono "$runner" "$tests" -noshadow -parallel none || status=1
done
exit $status
