# Starts and stops the stand-ins (and later the site) for the test command and the start command.
# Sourced by test.sh and start.sh. What they keep goes in $DATA (data/ unless the caller sets it).
SERVICE_PIDS=()
start_services() {
    # WinForms programs and their tests (DocTo3Hmisweb) need a display: start Xvfb where none is set
    # (-noreset: a server that resets as its last client leaves refuses the next program that connects meanwhile).
    if [ -z "${DISPLAY:-}" ] && command -v Xvfb >/dev/null; then
        local dfile; dfile=$(mktemp)
        Xvfb -displayfd 3 -screen 0 1024x768x24 -nolisten tcp -noreset 3>"$dfile" >/dev/null 2>&1 &
        SERVICE_PIDS+=($!)
        for _ in $(seq 100); do [ -s "$dfile" ] && break; sleep 0.1; done
        export DISPLAY=:$(head -1 "$dfile"); rm -f "$dfile"
    fi
    # SQL Server stand-in (stubs/SqlServer): TDS on 127.0.0.1, port from its settings, databases in $DATA/sqlserver.
    local root port; root=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
    DATA=${DATA:-$root/data}
    port=$(sed -nE 's/.*"Port" *: *([0-9]+).*/\1/p' "$root/stubs/SqlServer/appsettings.json")
    mkdir -p "$DATA"
    dotnet "$root/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll" "$root/stubs/SqlServer/appsettings.json" "$DATA/sqlserver" >"$DATA/sqlserver.log" 2>&1 &
    SERVICE_PIDS+=($!)
    for _ in $(seq 100); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.1; done
    # The Windows login that integrated-security connections (QuatatixDbTo) start with (gss-ntlmssp).
    export NTLM_USER_FILE=${NTLM_USER_FILE:-$root/stubs/SqlServer/ntlm-user}
    # GSM modem stand-in (stubs/Modem) on /tmp/ttyGSM0, the SMS section's PortNum; its modem-control
    # lines (libmodemlines.so) are preloaded into the Mono processes started from here on.
    mkdir -p "$DATA/modem"
    python3 "$root/stubs/Modem/modem.py" --port /tmp/ttyGSM0 --dir "$DATA/modem" >"$DATA/modem.log" 2>&1 &
    SERVICE_PIDS+=($!)
    if [ -f "$root/stubs/Modem/bin/libmodemlines.so" ]; then
        export LD_PRELOAD="$root/stubs/Modem/bin/libmodemlines.so${LD_PRELOAD:+:$LD_PRELOAD}"
    fi
    # Mail server stand-in (stubs/Mail): SMTP and POP3 on 127.0.0.1 (25, 110, the ports the mail pages use), boxes in $DATA/mail.
    mkdir -p "$DATA/mail"
    python3 "$root/stubs/Mail/mail.py" --host 127.0.0.1 --dir "$DATA/mail" >"$DATA/mail.log" 2>&1 &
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
    DATA=${DATA:-$root/data}
    mkdir -p "$DATA/nginx"
    sed -e "s|@DATA@|$DATA/nginx|g" -e "s|@SITE@|$root/site|g" -e "s|@USER@|$(id -un) $(id -gn)|g" "$root/scripts/nginx.conf" >"$DATA/nginx/nginx.conf"
    # Mono caches the configuration of 100 of the site's paths by default; the site has more (site.log then warns
    # that the LRUcache evictions count reached its max size).
    MONO_ASPNET_WEBCONFIG_CACHESIZE=2000 MONO_IOMAP=all LD_LIBRARY_PATH="$root/site/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" \
        fastcgi-mono-server4 /applications=/3Hmisweb:"$root/site" /socket=tcp:127.0.0.1:9000 >"$DATA/site.log" 2>&1 &
    SERVICE_PIDS+=($!)
    nginx -c "$DATA/nginx/nginx.conf" >"$DATA/nginx.log" 2>&1 &
    SERVICE_PIDS+=($!)
    for _ in $(seq 100); do (exec 3<>/dev/tcp/127.0.0.1/8080) 2>/dev/null && break; sleep 0.1; done
    for _ in $(seq 60); do
        curl -s -o /dev/null -m 120 -w '%{http_code}' http://127.0.0.1:8080/3Hmisweb/MisFrame/err.aspx | grep -q '^[1-4]' && return 0
        sleep 1
    done
    echo "the site did not start: see $DATA/site.log" >&2; return 1
}
