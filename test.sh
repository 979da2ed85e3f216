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

# Stand-ins and the site that the tests talk to (see README).
. "$ROOT/scripts/services.sh"
trap stop_services EXIT
start_services
# The web tests ask the running site (scripts/services.sh start_site).
if [ -d tests/Web.Tests ]; then start_site || echo "the site did not start"; fi

CONSOLE=${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe
passed=0; failed=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
    name=$(basename "$dll" .dll)
    mono "$CONSOLE" "$dll" --noheader --workers=1 --result="$RESULTS/$name.xml" > "$RESULTS/$name.log" 2>&1
    if [ -f "$RESULTS/$name.xml" ]; then
        line=$(grep -m1 '<test-run' "$RESULTS/$name.xml")
        p=$(sed -E 's/.* passed="([0-9]+)".*/\1/' <<<"$line")
        f=$(sed -E 's/.* failed="([0-9]+)".*/\1/' <<<"$line")
    else
        p=0; f=1
    fi
    echo "$name: $p passed, $f failed"
    if [ "$f" != "0" ]; then sed -n '/Errors, Failures and Warnings/,/Test Run Summary/p' "$RESULTS/$name.log" | head -80; fi
    passed=$((passed + p)); failed=$((failed + f))
done
echo "$passed passed, $failed failed"
[ "$failed" = "0" ]
