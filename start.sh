#!/usr/bin/env bash
# Starts SchoolJw: builds if needed, creates the database from src/DataBase/SchoolJw.sql when its file is
# missing, then runs Mono's FastCGI server with the site and nginx in front of it, until stopped.
# Settings: PORT (web, default 8080), FCGI_PORT (default 9000), SITE (the site folder, default src/).
set -eu
ROOT=$(cd "$(dirname "$0")" && pwd)
SITE=$(cd "${SITE:-$ROOT/src}" && pwd)
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
RUN=$(dirname "$SITE")/.run-$PORT
[ -f "$SITE/bin/SchoolJw.dll" ] || dotnet build "$ROOT/src/SchoolJw.vbproj" -o "$SITE/bin"
[ -f "$SITE/DataBase/SchoolJw.db" ] || sqlite3 "$SITE/DataBase/SchoolJw.db" < "$SITE/DataBase/SchoolJw.sql"
mkdir -p "$RUN/tmp"
cat > "$RUN/nginx.conf" <<CONF
daemon off;
worker_processes 1;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
    access_log off;
    client_body_temp_path $RUN/tmp/body;
    fastcgi_temp_path $RUN/tmp/fastcgi;
    proxy_temp_path $RUN/tmp/proxy;
    uwsgi_temp_path $RUN/tmp/uwsgi;
    scgi_temp_path $RUN/tmp/scgi;
    client_max_body_size 10m;
    server {
        listen 127.0.0.1:$PORT;
        rewrite ^/admin/(.*)\$ /\$1;
        location / {
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param REQUEST_URI \$uri\$is_args\$args;
            fastcgi_param HTTP_HOST \$http_host;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME $SITE\$fastcgi_script_name;
            fastcgi_index Default.aspx;
        }
    }
}
CONF
export MONO_IOMAP=all
fastcgi-mono-server4 /applications=/:"$SITE"/ /socket=tcp:127.0.0.1:"$FCGI_PORT" > "$RUN/fastcgi.log" 2>&1 &
FCGI_PID=$!
trap 'kill $FCGI_PID 2>/dev/null' EXIT
echo "SchoolJw: http://127.0.0.1:$PORT/admin/Default.aspx"
nginx -c "$RUN/nginx.conf"
