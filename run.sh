#!/usr/bin/env bash
# Builds and runs the back office on this machine with its stand-ins:
#   ./run.sh start   build, start everything, wait; Ctrl-C stops it
#   ./run.sh up      build and start everything in the background
#   ./run.sh down    stop what "up" started
#   ./run.sh test    build, start, run every test, stop
# Services (loopback only): SQL Server stand-in (stubs/TdsServer) on 1433, SMTP sink on 25
# (each mail a file under run/mail/new), fastcgi-mono-server4 on 9000, nginx on $PORT.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$(pwd)
RUN=$ROOT/run
PORT=${PORT:-8080}
SITE=$ROOT/Web/Site
export MONO_IOMAP=all
export NTLM_USER_FILE=$RUN/ntlm_users

build() {
  dotnet build BackEnd.sln -nologo -v q
}

wait_port() {
  for _ in $(seq 1 120); do
    (echo >/dev/tcp/127.0.0.1/"$1") 2>/dev/null && return 0
    sleep 0.5
  done
  echo "port $1 did not open" >&2
  return 1
}

down() {
  if [ -f "$RUN/pids" ]; then
    while read -r pid; do kill "$pid" 2>/dev/null || true; done < "$RUN/pids"
    rm -f "$RUN/pids"
  fi
  [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -s stop 2>/dev/null || true
}

up() {
  down
  mkdir -p "$RUN"
  rm -rf "$RUN/mail" "$RUN/db.sqlite"
  echo "EXAMPLE:velvira:velvira" > "$NTLM_USER_FILE"
  grep -q "sqlhost.example" /etc/hosts || echo "127.0.0.1 sqlhost.example" >> /etc/hosts

  dotnet stubs/TdsServer/bin/Debug/net10.0/TdsServer.dll --port 1433 --db "$RUN/db.sqlite" \
    --schema BEService/Database/schema.sql --seed BEService/Database/seed.sql > "$RUN/tds.log" 2>&1 &
  echo $! >> "$RUN/pids"
  /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:25 -c aiosmtpd.handlers.Mailbox "$RUN/mail" > "$RUN/smtp.log" 2>&1 &
  echo $! >> "$RUN/pids"
  fastcgi-mono-server4 /socket=tcp:127.0.0.1:9000 /applications=/VELVIRA:"$SITE" > "$RUN/fastcgi.log" 2>&1 &
  echo $! >> "$RUN/pids"
  sed -e "s|@RUN@|$RUN|g" -e "s|@SITE@|$SITE|g" -e "s|@PORT@|$PORT|g" Web/nginx.conf > "$RUN/nginx.conf"
  nginx -c "$RUN/nginx.conf"
  wait_port 1433; wait_port 25; wait_port 9000; wait_port "$PORT"
  echo "site: http://127.0.0.1:$PORT/VELVIRA/Admin/Default.aspx   mails: $RUN/mail/new"
}

case "${1:-start}" in
  start) build; up; trap down EXIT; echo "Ctrl-C stops it"; while sleep 3600; do :; done ;;
  up) build; up ;;
  down) down ;;
  test) build; up; trap down EXIT; dotnet test BackEnd.sln --no-build -nologo ;;
  *) echo "usage: $0 start|up|down|test" >&2; exit 2 ;;
esac
