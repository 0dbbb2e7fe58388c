#!/usr/bin/env bash
# Starts the web application (001_ObneNia/web) after the build: the SQL Server stand-in and Redis (unless already listening),
# Mono's FastCGI server and nginx, all on 127.0.0.1; prints the address; stops them all on Ctrl-C.
# PORT: the stand-in's port (14330); WEB_PORT: the site's port (8080); BIN_DIR: where the site's assemblies come from.
set -uo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# The pages' server scripts (031) compile through stubs/vbnc.
export PATH="$PWD/stubs/vbnc:$PATH"
PORT=${PORT:-14330}; WEB_PORT=${WEB_PORT:-8080}; BIN_DIR=${BIN_DIR:-001_ObneNia/src/bin/Debug}
web=$PWD/001_ObneNia/web
work=$(mktemp -d)
pids=()
stop() { for p in "${pids[@]}"; do kill "$p" 2>/dev/null; done; wait 2>/dev/null; rm -rf "$work"; }
trap stop EXIT
trap 'exit 130' INT TERM
mkdir -p "$web/bin" && cp "$BIN_DIR"/*.dll "$web/bin/" || { echo "build first: no $BIN_DIR"; exit 1; }
sed "s/127\.0\.0\.1,14330/127.0.0.1,$PORT/" DB.Config > "$web/DB.Config"
if ! (exec 3<>/dev/tcp/127.0.0.1/6379) 2>/dev/null; then
  redis-server --bind 127.0.0.1 --port 6379 --save "" --appendonly no >"$work/redis.log" 2>&1 &
  pids+=($!)
fi
if ! (exec 3<>/dev/tcp/127.0.0.1/"$PORT") 2>/dev/null; then
  dotnet stubs/SqlServer/bin/Debug/SqlServer.dll --port "$PORT" --schema db >"$work/sqlserver.log" 2>&1 &
  pids+=($!)
  for i in $(seq 1 120); do grep -q "listening on" "$work/sqlserver.log" && break; sleep 0.5; done
  grep -q "listening on" "$work/sqlserver.log" || { cat "$work/sqlserver.log"; exit 1; }
fi
fastcgi-mono-server4 /applications=/:"$web" /socket=unix:"$work/fcgi.sock" >"$work/fastcgi.log" 2>&1 &
pids+=($!)
mkdir -p "$work/tmp"
cat >"$work/nginx.conf" <<CONF
daemon off;
master_process off;
pid $work/nginx.pid;
error_log $work/nginx-error.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log $work/nginx-access.log;
  client_body_temp_path $work/tmp/body;
  fastcgi_temp_path $work/tmp/fastcgi;
  proxy_temp_path $work/tmp/proxy;
  uwsgi_temp_path $work/tmp/uwsgi;
  scgi_temp_path $work/tmp/scgi;
  client_max_body_size 100m;
  server {
    listen 127.0.0.1:$WEB_PORT;
    root $web;
    location = / { return 302 /SysForm/SysLogin.aspx; }
    location ~* ^/(bin/|DB\.Config|web\.config|Global\.asax|Debug\.Sys) { return 404; }
    location ~ \.(aspx|ashx|asmx|axd)\$ {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass unix:$work/fcgi.sock;
    }
  }
}
CONF
nginx -c "$work/nginx.conf" -p "$work" -e "$work/nginx-error.log" >"$work/nginx.log" 2>&1 &
pids+=($!)
sleep 1
kill -0 "${pids[-1]}" 2>/dev/null || { cat "$work/nginx.log" "$work/nginx-error.log"; exit 1; }
echo "Web application: http://127.0.0.1:$WEB_PORT/SysForm/SysLogin.aspx  (Ctrl-C stops it; logs in $work)"
wait -n "${pids[@]}"
echo "A process of the site ended; the last lines of the logs:"; tail -n 15 "$work"/*.log
