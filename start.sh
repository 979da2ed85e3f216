#!/bin/bash
# Starts the program: builds what changed, assembles site/, starts the stand-ins and the site
# (scripts/services.sh) and prints its address. They run on after this returns; `./start.sh stop` ends them.
set -u
cd "$(dirname "$0")"
PIDS=data/start.pids
if [ "${1:-}" = stop ]; then
    [ -f "$PIDS" ] && kill $(cat "$PIDS") 2>/dev/null
    rm -f "$PIDS"
    exit 0
fi
dotnet build Enterprise.sln -nologo -clp:ErrorsOnly -p:WarningLevel=0 || exit 1
export MONO_IOMAP=all
. scripts/services.sh
start_services
start_site || { stop_services; exit 1; }
echo "${SERVICE_PIDS[@]}" > "$PIDS"
echo "The site is at http://127.0.0.1:8080/3Hmisweb/ (./start.sh stop ends it)"
