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
    # SQL Server stand-in (stubs/SqlServer): TDS on 127.0.0.1, port and data folder (data/sqlserver) from its settings.
    local root port; root=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
    port=$(sed -nE 's/.*"Port" *: *([0-9]+).*/\1/p' "$root/stubs/SqlServer/appsettings.json")
    mkdir -p "$root/data"
    dotnet "$root/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll" "$root/stubs/SqlServer/appsettings.json" >"$root/data/sqlserver.log" 2>&1 &
    SERVICE_PIDS+=($!)
    for _ in $(seq 100); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.1; done
    # The Windows login that integrated-security connections (QuatatixDbTo) start with (gss-ntlmssp).
    export NTLM_USER_FILE=${NTLM_USER_FILE:-$root/stubs/SqlServer/ntlm-user}
    # GSM modem stand-in (stubs/Modem) on /tmp/ttyGSM0, the SMS section's PortNum; its modem-control
    # lines (libmodemlines.so) are preloaded into the Mono processes started from here on.
    local modem_root; modem_root=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
    mkdir -p "$modem_root/data/modem"
    python3 "$modem_root/stubs/Modem/modem.py" --port /tmp/ttyGSM0 --dir "$modem_root/data/modem" >"$modem_root/data/modem.log" 2>&1 &
    SERVICE_PIDS+=($!)
    if [ -f "$modem_root/stubs/Modem/bin/libmodemlines.so" ]; then
        export LD_PRELOAD="$modem_root/stubs/Modem/bin/libmodemlines.so${LD_PRELOAD:+:$LD_PRELOAD}"
    fi
    # Mail server stand-in (stubs/Mail): SMTP and POP3 on 127.0.0.1 (25, 110, the ports the mail pages use), boxes in data/mail.
    mkdir -p "$root/data/mail"
    python3 "$root/stubs/Mail/mail.py" --host 127.0.0.1 --dir "$root/data/mail" >"$root/data/mail.log" 2>&1 &
    SERVICE_PIDS+=($!)
    :
}
stop_services() {
    for pid in "${SERVICE_PIDS[@]}"; do kill "$pid" 2>/dev/null; done
}
# The web site (README, "Start"): scripts/site.sh assembles site/; Debian's mono-fastcgi-server4 runs it
# behind nginx on 127.0.0.1:8080 (xsp4 4.2 does not start under Mono 6.8), with site/bin (the INI
# stand-in libkernel32.so) on Mono's library path. Their ids join SERVICE_PIDS, so stop_services ends
# them. Returns when the site has answered a first request.
start_site() {
    local root; root=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
    "$root/scripts/site.sh" || return 1
    mkdir -p "$root/data/nginx"
    sed -e "s|@DATA@|$root/data/nginx|g" -e "s|@SITE@|$root/site|g" "$root/scripts/nginx.conf" >"$root/data/nginx/nginx.conf"
    # Mono caches the configuration of 100 of the site's paths by default; the site has more (site.log then warns
    # that the LRUcache evictions count reached its max size).
    MONO_ASPNET_WEBCONFIG_CACHESIZE=2000 MONO_IOMAP=all LD_LIBRARY_PATH="$root/site/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" \
        fastcgi-mono-server4 /applications=/:"$root/site" /socket=tcp:127.0.0.1:9000 >"$root/data/site.log" 2>&1 &
    SERVICE_PIDS+=($!)
    nginx -c "$root/data/nginx/nginx.conf" >"$root/data/nginx.log" 2>&1 &
    SERVICE_PIDS+=($!)
    for _ in $(seq 100); do (exec 3<>/dev/tcp/127.0.0.1/8080) 2>/dev/null && break; sleep 0.1; done
    for _ in $(seq 60); do
        curl -s -o /dev/null -m 120 -w '%{http_code}' http://127.0.0.1:8080/MisFrame/err.aspx | grep -q '^[1-4]' && return 0
        sleep 1
    done
    echo "the site did not start: see data/site.log" >&2; return 1
}
