#!/bin/bash
# Builds everything in Enterprise.sln and runs every NUnit test under Mono.
# Ends with the line "N passed, N failed"; exits non-zero when a test or the build fails.
set -u
cd "$(dirname "$0")"
ROOT=$PWD
export MONO_IOMAP=all
RESULTS=$ROOT/tests/results
mkdir -p "$RESULTS"
rm -f "$RESULTS"/*.xml

if ! dotnet build Enterprise.sln -nologo -clp:ErrorsOnly -p:WarningLevel=0; then
    echo "build failed"
    echo "0 passed, 1 failed"
    exit 1
fi

# Stand-ins and the site that the tests talk to (see README), on data of their own that each run starts afresh.
export DATA=$ROOT/data/test
rm -rf "$DATA"
. "$ROOT/scripts/services.sh"
trap stop_services EXIT
start_services
# The web tests ask the running site (scripts/services.sh start_site).
if [ -d tests/Web.Tests ]; then start_site || echo "the site did not start"; fi

CONSOLE=${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe
passed=0; failed=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
    name=$(basename "$dll" .dll)
    mono "$CONSOLE" "$dll" --noheader --inprocess --result="$RESULTS/$name.xml" > "$RESULTS/$name.log" 2>&1
    # The totals of the run; a run that ended without them (a crash) counts as one failure.
    line=$(grep -m1 -o '<test-run [^>]*>' "$RESULTS/$name.xml" 2>/dev/null)
    p=$(grep -o ' passed="[0-9]*"' <<<"$line" | grep -o '[0-9][0-9]*')
    f=$(grep -o ' failed="[0-9]*"' <<<"$line" | grep -o '[0-9][0-9]*')
    if [ -z "$p" ] || [ -z "$f" ]; then p=${p:-0}; f=$(( ${f:-0} + 1 )); fi
    echo "$name: $p passed, $f failed"
    if [ "$f" != "0" ]; then sed -n '/Errors, Failures and Warnings/,/Test Run Summary/p' "$RESULTS/$name.log" | head -80; fi
    passed=$((passed + p)); failed=$((failed + f))
done
echo "$passed passed, $failed failed"
[ "$failed" = "0" ]
