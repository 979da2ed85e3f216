# Starts and stops the stand-ins (and later the site) for the test command and the start command.
# Sourced by test.sh and start.sh.
SERVICE_PIDS=()
start_services() {
    # WinForms programs and their tests (DocTo3Hmisweb) need a display: start Xvfb where none is set.
    if [ -z "${DISPLAY:-}" ] && command -v Xvfb >/dev/null; then
        local dfile; dfile=$(mktemp)
        Xvfb -displayfd 3 -screen 0 1024x768x24 -nolisten tcp 3>"$dfile" >/dev/null 2>&1 &
        SERVICE_PIDS+=($!)
        for _ in $(seq 100); do [ -s "$dfile" ] && break; sleep 0.1; done
        export DISPLAY=:$(head -1 "$dfile"); rm -f "$dfile"
    fi
    :
}
stop_services() {
    for pid in "${SERVICE_PIDS[@]}"; do kill "$pid" 2>/dev/null; done
}
