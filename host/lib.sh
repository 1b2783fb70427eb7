# Shared by host/start, host/stop and host/test: settings, build and start/stop helpers.
# Ports and paths are settings; every server binds 127.0.0.1 only.
HTTP_PORT=${HTTP_PORT:-8080}
FASTCGI_PORT=${FASTCGI_PORT:-9000}
SQL_PORT=${SQL_PORT:-14330}

ROOT=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)
SITE=${SITE:-$ROOT/site}
RUN=${RUN:-$ROOT/.run}
SQL_DB=${SQL_DB:-$RUN/Travel_System_Centralized.db}
SQL_SCHEMA=${SQL_SCHEMA:-$SITE/App_Data/schema.sql}
# The SQL Server stand-in (stubs/SqlServer); its build output.
SQLSERVER_PROJECT=${SQLSERVER_PROJECT:-$ROOT/stubs/SqlServer/SqlServer.vbproj}
SQLSERVER_DLL=${SQLSERVER_DLL:-$ROOT/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll}
SIGNIN_URL="http://127.0.0.1:$HTTP_PORT/admin/login.aspx"

export MONO_IOMAP=all
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 DOTNET_SKIP_FIRST_TIME_EXPERIENCE=1

log() { echo "[host] $*" >&2; }

build_all() {
  log "building the site (src/App.vbproj)"
  dotnet build "$ROOT/src/App.vbproj" -nologo -v:quiet -clp:NoSummary
  if [ -f "$SQLSERVER_PROJECT" ]; then
    log "building the SQL Server stand-in"
    dotnet build "$SQLSERVER_PROJECT" -nologo -v:quiet -clp:NoSummary
  fi
}

# Keep web.config's connection string on the stand-in's port.
set_sql_port() {
  sed -i -E "s/(Data Source=127\.0\.0\.1,)[0-9]+/\1$SQL_PORT/" "$SITE/web.config"
}

# A pid file counts only while its pid is still one of these servers, not a process that took
# over the number after a restart.
pid_alive() { [ -f "$1" ] && kill -0 "$(cat "$1")" 2>/dev/null && grep -qaE 'nginx|mono|SqlServer' "/proc/$(cat "$1")/cmdline"; }

port_open() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }

# Refuses to start a server on a port that something else already holds.
port_free() { # port name
  if port_open "$1"; then log "127.0.0.1:$1 is already in use; cannot start $2"; return 1; fi
}

wait_port() { # port seconds name
  local i
  for ((i = 0; i < $2 * 5; i++)); do
    port_open "$1" && return 0
    sleep 0.2
  done
  log "$3 did not open 127.0.0.1:$1 in $2 s"; return 1
}

start_sqlserver() { # extra .sql files
  if [ ! -f "$SQLSERVER_DLL" ]; then log "no SQL Server stand-in at $SQLSERVER_DLL; not started"; return 0; fi
  pid_alive "$RUN/sqlserver.pid" && { log "SQL Server stand-in already running"; return 0; }
  port_free "$SQL_PORT" "the SQL Server stand-in" || return 1
  log "starting the SQL Server stand-in on 127.0.0.1:$SQL_PORT (db $SQL_DB)"
  nohup dotnet "$SQLSERVER_DLL" --port "$SQL_PORT" --db "$SQL_DB" --schema "$SQL_SCHEMA" "$@" \
    >"$RUN/sqlserver.log" 2>&1 </dev/null &
  echo $! >"$RUN/sqlserver.pid"
  wait_port "$SQL_PORT" 30 "SQL Server stand-in" || { tail -20 "$RUN/sqlserver.log" >&2; return 1; }
}

start_fastcgi() {
  pid_alive "$RUN/fastcgi.pid" && { log "FastCGI server already running"; return 0; }
  port_free "$FASTCGI_PORT" fastcgi-mono-server4 || return 1
  log "starting fastcgi-mono-server4 on 127.0.0.1:$FASTCGI_PORT (site $SITE)"
  nohup fastcgi-mono-server4 "/applications=/:$SITE" "/socket=tcp:127.0.0.1:$FASTCGI_PORT" \
    /loglevels=Standard >"$RUN/fastcgi.log" 2>&1 </dev/null &
  echo $! >"$RUN/fastcgi.pid"
  wait_port "$FASTCGI_PORT" 60 "fastcgi-mono-server4" || { tail -20 "$RUN/fastcgi.log" >&2; return 1; }
}

start_nginx() {
  pid_alive "$RUN/nginx.pid" && { log "nginx already running"; return 0; }
  port_free "$HTTP_PORT" nginx || return 1
  mkdir -p "$RUN/nginx"
  local user=""
  [ "$(id -u)" = 0 ] && user="user root;"
  sed -e "s#@RUN@#$RUN#g" -e "s#@SITE@#$SITE#g" -e "s#@HTTP_PORT@#$HTTP_PORT#g" \
      -e "s#@FASTCGI_PORT@#$FASTCGI_PORT#g" -e "s#@USER@#$user#g" \
      "$ROOT/host/nginx.conf" >"$RUN/nginx.conf"
  log "starting nginx on 127.0.0.1:$HTTP_PORT"
  nginx -p "$RUN/nginx" -e "$RUN/nginx-error.log" -c "$RUN/nginx.conf"
}

# Waits until the sign-in page answers (the first request loads the application).
wait_site() {
  local i code
  for ((i = 0; i < 120; i++)); do
    code=$(curl -s -o /dev/null -w '%{http_code}' --max-time 60 "$SIGNIN_URL" || true)
    case "$code" in 2??|3??) return 0 ;; 000|502|503|504) sleep 0.5 ;; *) log "$SIGNIN_URL answered $code"; return 1 ;; esac
  done
  log "$SIGNIN_URL did not answer"; return 1
}

stop_one() { # pid file, name
  if pid_alive "$1"; then
    local pid; pid=$(cat "$1")
    log "stopping $2 ($pid)"
    kill "$pid" 2>/dev/null || true
    for _ in $(seq 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
    kill -9 "$pid" 2>/dev/null || true
  fi
  rm -f "$1"
}

stop_all() {
  stop_one "$RUN/nginx.pid" nginx
  stop_one "$RUN/fastcgi.pid" fastcgi-mono-server4
  stop_one "$RUN/sqlserver.pid" "SQL Server stand-in"
}
