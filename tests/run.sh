#!/usr/bin/env bash
# The test command: builds the tool, the framework, the stand-ins and the tests, starts the stand-ins with a fresh
# install in a new folder, and runs the xunit tests under Xvfb (MONO_IOMAP=all). Fails when a test fails or none ran.
set -eu
cd "$(dirname "$0")/.."
. stubs/standins.sh
standins_build
out=tests/ePAPAIOCRSupportTool.Tests/bin/Debug/net48
dotnet build -nologo -v q tests/ePAPAIOCRSupportTool.Tests/ePAPAIOCRSupportTool.Tests.vbproj
bash stubs/Win32/build.sh "$out"
export EPAP_STANDIN_ROOT=$(mktemp -d)
trap 'standins_stop; rm -rf "$EPAP_STANDIN_ROOT"' EXIT
standins_start "$EPAP_STANDIN_ROOT"
export EPAP_CLOUD_DATA=$EPAP_STANDIN_ROOT/CloudData.xml
# A temp folder with a Japanese name, as a Windows user with a Japanese user name has (ScanSnap GetInfo's path).
export TMPDIR=$EPAP_STANDIN_ROOT/一時フォルダ LANG=C.UTF-8
mkdir -p "$TMPDIR"
set +e
MONO_IOMAP=all xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  "$out/ePAPAIOCRSupportTool.Tests.dll" -noshadow | tee "$EPAP_STANDIN_ROOT/xunit.log"
rc=${PIPESTATUS[0]}
set -e
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$EPAP_STANDIN_ROOT/xunit.log" | tail -1)
read -r total errors failed skipped <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
echo "tests: $((${total:-0} - ${failed:-0} - ${skipped:-0})) passed, $((${failed:-0} + ${errors:-0})) failed"
[ "$rc" -eq 0 ] && [ "${total:-0}" -gt 0 ]
