# Starts and stops the stand-ins (and later the site) for the test command and the start command.
# Sourced by test.sh and start.sh.
SERVICE_PIDS=()
start_services() {
    :
}
stop_services() {
    for pid in "${SERVICE_PIDS[@]}"; do kill "$pid" 2>/dev/null; done
}
