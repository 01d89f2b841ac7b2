#!/usr/bin/env bash
# Starts or stops the stand-in for the DalriVel web services on 127.0.0.1:80: nginx in front of
# fastcgi-mono-server4, which runs the ASP.NET application built into out/server. (Debian's
# xsp4 4.2 no longer starts on Mono 6.8: it needs Mono.Security types that 6.8 dropped.)
#   server.sh start [CONTENT_FOLDER]    (default: out/server/content; a running one is replaced)
#   server.sh stop
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
site=$(cd "$here/../../out/server" && pwd)
run=/tmp/dalrivel-server
case "${1:-start}" in
start)
  "$0" stop
  mkdir -p "$run"
  if [ -n "${2:-}" ]; then export DALRIVEL_CONTENT=$(cd "$2" && pwd); fi
  setsid fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:9000 > "$run/fastcgi.log" 2>&1 < /dev/null &
  nginx -p "$run/" -c "$here/nginx.conf"
  # The first request starts the application.
  for _ in $(seq 60); do
    curl -s -o /dev/null -m 30 http://dsv2.contentsvc.example/ccav2/ccav2.asmx?WSDL && exit 0
    sleep 1
  done
  echo "the server did not answer" >&2; exit 1 ;;
stop)
  nginx -p "$run/" -c "$here/nginx.conf" -s stop 2> /dev/null || true
  pkill -f "fastcgi-mono-server4.exe /applications=/:$site " 2> /dev/null || true ;;
esac
