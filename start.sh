#!/bin/bash
# Starts the whole program: the SQL Server stand-in (stubs/SqlServer) on a fresh database made
# from db/schema.sql, the site in src/ on fastcgi-mono-server4, and nginx in front of it on
# 127.0.0.1:$PORT. Stops them all when it ends (Ctrl-C).
set -e
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/run
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
DB_PORT=$(grep -o '127.0.0.1,[0-9]*' src/web.config | cut -d, -f2)

dotnet build src/App.vbproj -nologo -v:q
dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v:q
rm -rf "$RUN" src/uploads
mkdir -p "$RUN"
trap 'kill $(jobs -p) 2>/dev/null; wait' EXIT
trap 'exit 0' INT TERM

dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll "$DB_PORT" "$RUN/db.sqlite" db/schema.sql > "$RUN/sqlserver.log" 2>&1 &
fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=tcp:127.0.0.1:$FCGI_PORT > "$RUN/fastcgi.log" 2>&1 &
cat > "$RUN/nginx.conf" <<CONF
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
	access_log off;
	client_body_temp_path $RUN/body;
	fastcgi_temp_path $RUN/fastcgi;
	client_max_body_size 10m;
	server {
		listen 127.0.0.1:$PORT;
		root $ROOT/src;
		location / {
			fastcgi_pass 127.0.0.1:$FCGI_PORT;
			include /etc/nginx/fastcgi_params;
			fastcgi_param PATH_INFO "";
			fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
		}
	}
}
CONF
nginx -c "$RUN/nginx.conf" -p "$RUN" &

URL=http://127.0.0.1:$PORT/Admin/login.aspx
for i in $(seq 120); do
	curl -sf -o /dev/null "$URL" && break
	sleep 1
done
curl -sf -o /dev/null "$URL"
echo "$URL"
wait
