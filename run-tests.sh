#!/usr/bin/env bash
# Installs what is missing, sets up the database, builds everything and runs the tests under Xvfb.
set -e
cd "$(dirname "$0")"
need=""
for p in mono-complete libgdiplus xvfb xauth postgresql fonts-dejavu-core poppler-utils; do dpkg -s $p >/dev/null 2>&1 || need="$need $p"; done
if [ -n "$need" ]; then apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null; fi
bash src/setup-db.sh
dotnet build stubs/Host/Host.vbproj -v q -nologo
dotnet build tests/selraFen.Tests/selraFen.Tests.vbproj -v q -nologo
runner=$(ls -d ~/.nuget/packages/nunit.consolerunner/3.16.3/tools)/nunit3-console.exe
cd tests/selraFen.Tests/bin/Debug/net48
export MONO_IOMAP=all LANG=fr_FR.UTF-8
set +e
xvfb-run -a -s "-screen 0 1280x800x24" mono "$runner" selraFen.Tests.dll --noresult --workers=1 "$@" | tee /tmp/selrafen-tests.log
rc=${PIPESTATUS[0]}
summary=$(grep -E "^\s*Test Count:" /tmp/selrafen-tests.log | tail -1)
passed=$(echo "$summary" | sed -E 's/.*Passed: ([0-9]+).*/\1/')
failed=$(echo "$summary" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
echo "${passed:-0} passed, ${failed:-0} failed"
exit $rc
