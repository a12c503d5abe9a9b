#!/usr/bin/env bash
# Starts DRAVANIX: builds it if needed, then runs the SQL Server stand-in (127.0.0.1:14330),
# fastcgi-mono-server4 (127.0.0.1:9123) and nginx (http://127.0.0.1:8080) in the background.
# Logs, pid files and the nginx config go into .run/. scripts/stop.sh stops them.
set -euo pipefail
ROOT="$(cd "$(dirname "$0")/.." && pwd)"
RUN="$ROOT/.run"
SQL_PORT=${DRAVANIX_SQL_PORT:-14330}
FCGI_PORT=${DRAVANIX_FCGI_PORT:-9123}
HTTP_PORT=${DRAVANIX_HTTP_PORT:-8080}
export MONO_IOMAP=all

"$ROOT/scripts/stop.sh"
trap '[ $? = 0 ] || "$ROOT/scripts/stop.sh"' EXIT
mkdir -p "$RUN/bin" "$RUN/nginx" "$ROOT/src/App_Data/spool"

echo "Building ..."
dotnet build "$ROOT/src/DRAVANIX.vbproj" -nologo -v quiet > "$RUN/build.log" 2>&1 || { tail -30 "$RUN/build.log"; exit 1; }
SQL="$ROOT/stubs/SqlServer"
if [ -f "$SQL/SqlServer.vbproj" ]; then
  dotnet build "$SQL/SqlServer.vbproj" -nologo -v quiet >> "$RUN/build.log" 2>&1 || { tail -30 "$RUN/build.log"; exit 1; }
fi

# Mono's ASP.NET compiles VB markup by running `vbnc`: Roslyn's vbc.exe (NuGet package
# Microsoft.Net.Compilers.Toolset, restored by the build) under Mono.
TOOLSET="$(dotnet msbuild "$ROOT/src/DRAVANIX.vbproj" -nologo -getProperty:PkgMicrosoft_Net_Compilers_Toolset)"
[ -f "$TOOLSET/tasks/net472/vbc.exe" ] || { echo "vbc.exe not found under '$TOOLSET'"; exit 1; }
# Mono's VB code provider passes no embedded resources: the shim adds the .resources files that
# Mono made from App_GlobalResources/*.resx to that assembly (GetGlobalResourceObject reads them).
cat > "$RUN/bin/vbnc" <<SHIM
#!/bin/sh
res=""
for a in "\$@"; do
  case "\$a" in /out:*App_GlobalResources.*)
    for f in "\$(dirname "\${a#/out:}")"/Resources.*.resources; do [ -f "\$f" ] && res="\$res /resource:\$f"; done ;;
  esac
done
exec mono "$TOOLSET/tasks/net472/vbc.exe" "\$@" \$res
SHIM
chmod +x "$RUN/bin/vbnc"
export PATH="$RUN/bin:$PATH"

# start NAME COMMAND...: runs COMMAND in its own process group, output in .run/NAME.log.
start() {
  local name=$1; shift
  setsid "$@" > "$RUN/$name.log" 2>&1 < /dev/null &
  echo $! > "$RUN/$name.pid"
}

# wait_for NAME TEST...: waits up to 120 s for TEST to succeed while NAME's process lives.
wait_for() {
  local name=$1; shift
  for _ in $(seq 1 240); do
    if "$@"; then return 0; fi
    kill -0 "$(cat "$RUN/$name.pid")" 2>/dev/null || { echo "$name stopped:"; tail -30 "$RUN/$name.log"; exit 1; }
    sleep 0.5
  done
  echo "$name does not answer:"; tail -30 "$RUN/$name.log"; exit 1
}
port_open() { (exec 3<> "/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
web_answers() {
  local code
  code=$(curl -s -o /dev/null -m 60 -w '%{http_code}' "http://127.0.0.1:$HTTP_PORT/") || true
  [ "$code" != 000 ] && [ "$code" != 502 ] && [ "$code" != 504 ]
}

port_free() { if port_open "$1"; then echo "127.0.0.1:$1 is taken by another program; stop it first"; exit 1; fi; }

if [ -f "$SQL/bin/SqlServer.exe" ]; then
  port_free "$SQL_PORT"
  start sqlserver mono "$SQL/bin/SqlServer.exe" "$SQL_PORT" "$SQL/data.txt"
  wait_for sqlserver port_open "$SQL_PORT"
else
  echo "warning: $SQL/bin/SqlServer.exe is missing; no database stand-in runs"
fi

port_free "$FCGI_PORT"
port_free "$HTTP_PORT"
start fastcgi fastcgi-mono-server4 "/applications=/:$ROOT/src" "/socket=tcp:127.0.0.1:$FCGI_PORT"

USER_LINE=""
[ "$(id -u)" = 0 ] && USER_LINE="user root;"
cat > "$RUN/nginx.conf" <<CONF
$USER_LINE
daemon off;
worker_processes 1;
pid $RUN/nginx/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 256; }
http {
  include /etc/nginx/mime.types;
  default_type application/octet-stream;
  access_log $RUN/nginx-access.log;
  client_body_temp_path $RUN/nginx/client_body;
  proxy_temp_path $RUN/nginx/proxy;
  fastcgi_temp_path $RUN/nginx/fastcgi;
  uwsgi_temp_path $RUN/nginx/uwsgi;
  scgi_temp_path $RUN/nginx/scgi;
  client_max_body_size 50m;
  server {
    listen 127.0.0.1:$HTTP_PORT;
    server_name localhost;
    root $ROOT/src;
    # Static files straight from src/, everything else through Mono.
    location ~* \.(js|css|htm|html|gif|png|jpg|jpeg|ico)\$ { }
    location / {
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_read_timeout 3600s;
    }
  }
}
CONF
start nginx nginx -e "$RUN/nginx-error.log" -c "$RUN/nginx.conf"
wait_for nginx port_open "$HTTP_PORT"
wait_for fastcgi web_answers

echo "DRAVANIX runs: open http://127.0.0.1:$HTTP_PORT/Web/Login.aspx"
