#!/bin/bash
# Starts ValneTia and its stand-ins on 127.0.0.1, each in the background, and returns when all
# answer:  SQL Server stand-in :14330, SMTP stand-in :2525, the web app (nginx in front of
# fastcgi-mono-server4) at http://127.0.0.1:8080/, the outside-services stand-in (stubs/services)
# at http://127.0.0.1:8081/.   "./start.sh stop" stops them again.
# Runtime files (logs, the stand-in database, mail received) go under run/.
set -e
ROOT="$(cd "$(dirname "$0")" && pwd)"
RUN="$ROOT/run"
export MONO_IOMAP=all

stop() {
    for p in nginx fastcgi services sqlserver mail; do
        if [ -f "$RUN/$p.pid" ]; then kill "$(cat "$RUN/$p.pid")" 2>/dev/null || true; rm -f "$RUN/$p.pid"; fi
    done
}

wait_port() {
    for i in $(seq 1 120); do
        (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0
        sleep 0.5
    done
    echo "start.sh: nothing answers on port $1" >&2; return 1
}

if [ "$1" = "stop" ]; then stop; exit 0; fi
stop
mkdir -p "$RUN/mail" "$RUN/nginx" "$ROOT/src/App_Data" "$ROOT/src/LogFile" "$ROOT/src/DStatement" "$ROOT/src/KtrackGo_Statements" "$ROOT/src/KtrackUploadDoc" "$ROOT/src/Ktrackgo_DepositSlip"
rm -f "$RUN"/mail/*.eml

dotnet build "$ROOT/src/ValneTia.vbproj" -nologo -v q
dotnet build "$ROOT/stubs/sqlserver/SqlServer.vbproj" -nologo -v q -o "$RUN/bin/sqlserver"
dotnet build "$ROOT/stubs/mail/Mail.vbproj" -nologo -v q -o "$RUN/bin/mail"
dotnet build "$ROOT/stubs/services/Services.vbproj" -nologo -v q

dotnet "$RUN/bin/sqlserver/SqlServer.dll" 14330 "$RUN/sqlserver.db" "$ROOT/stubs/sqlserver/sql" > "$RUN/sqlserver.log" 2>&1 &
echo $! > "$RUN/sqlserver.pid"
dotnet "$RUN/bin/mail/Mail.dll" 2525 "$RUN/mail" > "$RUN/mail.log" 2>&1 &
echo $! > "$RUN/mail.pid"

# Mono's ASP.NET compiles Language="vb" markup with "vbnc", which Debian no longer ships: the SDK's vbc stands in.
printf '#!/bin/sh\nexec dotnet %s -sdkpath:/usr/lib/mono/4.5 "$@"\n' "$(ls "$(dirname "$(readlink -f "$(command -v dotnet)")")"/sdk/*/Roslyn/bincore/vbc.dll | tail -1)" > "$RUN/bin/vbnc"
chmod +x "$RUN/bin/vbnc"
cd "$ROOT/src"
PATH="$RUN/bin:$PATH" fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:9000 /printlog=True > "$RUN/fastcgi.log" 2>&1 &
echo $! > "$RUN/fastcgi.pid"
(cd "$ROOT/stubs/services" && exec fastcgi-mono-server4 /applications=/:"$ROOT/stubs/services" /socket=tcp:127.0.0.1:9001 /printlog=True) > "$RUN/services.log" 2>&1 &
echo $! > "$RUN/services.pid"
sed "s#@RUN@#$RUN#g; s#@SRC@#$ROOT/src#g; s#@SERVICES@#$ROOT/stubs/services#g" "$ROOT/nginx.conf" > "$RUN/nginx/nginx.conf"
nginx -c "$RUN/nginx/nginx.conf" -p "$RUN/nginx"

wait_port 14330; wait_port 2525; wait_port 9000; wait_port 8080; wait_port 9001; wait_port 8081
# The first request builds the service host; requests that arrive while it is being built can
# be lost, so one goes first, alone.
curl -s -o /dev/null -m 300 "http://127.0.0.1:8080/SmartService.svc" || true
# Mono trusts the SMTP stand-in's own certificate (for senders that turn STARTTLS on).
cert-sync --quiet --user "$RUN/mail/tls/smtp-cert.crt"
echo "ValneTia: http://127.0.0.1:8080/SmartService.svc  (stop with: $0 stop)"
