#!/usr/bin/env bash
# Runs every test assembly in out/tests/ with the xunit console runner under Mono, inside Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
export MONO_IOMAP=all
xvfb-run -a mono "$runner" out/tests/*.Tests.dll -noshadow -parallel none
