#!/usr/bin/env bash
# Builds the web site into site/ and serves it on 127.0.0.1: nginx on PORT (default 8080) hands the requests over
# FastCGI to Debian's fastcgi-mono-server4 (the ASP.NET host). Debian's xsp4 (mono-xsp4 4.2) does not start under
# Mono 6.8. Applications: /Services (006: ImportService.svc, ManagementService.svc) and /Console (002 + 004).
# Usage: web/start.sh [PORT]   (stops with Ctrl-C; FCGI_PORT, default 9000, is the FastCGI port; SITE, default site/,
# the folder it is laid out in, e-mail in SITE/Mail; DB, default evneno, the database)
set -euo pipefail
cd "$(dirname "$0")/.."
ROOT=$(pwd)
PORT=${1:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
SITE=${SITE:-$ROOT/site}

dotnet build 006_EvneNoServices/EvneNo.Services.csproj -nologo -v q -clp:ErrorsOnly
mkdir -p "$SITE/Services/bin" "$SITE/nginx/temp" /var/lib/evneno/uploads /var/lib/evneno/mail
cp 006_EvneNoServices/site/* "$SITE/Services/"
cp -r 006_EvneNoServices/bin/Debug/. "$SITE/Services/bin/"
web/console.sh
# the client update files that the console downloads are served by this site (ClientVersionInfoUrl, LatestVersion.ini)
sed -i "s#http://127.0.0.1:8080/#http://127.0.0.1:$PORT/#" "$SITE/Console/web.config" "$SITE/Console/Content/LatestVersion.ini"
APPLICATIONS="/Services:$SITE/Services/,/Console:$SITE/Console/"
sed -i "s/Database=evneno;/Database=${DB:-evneno};/" "$SITE/Services/web.config" "$SITE/Console/web.config"
mkdir -p "$SITE/Mail"
sed -i "s|pickupDirectoryLocation=\"[^\"]*\"|pickupDirectoryLocation=\"$SITE/Mail\"|" "$SITE/Console/web.config"

cat > "$SITE/nginx/nginx.conf" <<CONF
daemon off;
worker_processes 1;
pid $SITE/nginx/nginx.pid;
error_log $SITE/nginx/error.log;
events { worker_connections 64; }
http {
	access_log $SITE/nginx/access.log;
	client_body_temp_path $SITE/nginx/temp/body;
	fastcgi_temp_path $SITE/nginx/temp/fastcgi;
	proxy_temp_path $SITE/nginx/temp/proxy;
	uwsgi_temp_path $SITE/nginx/temp/uwsgi;
	scgi_temp_path $SITE/nginx/temp/scgi;
	client_max_body_size 16m;
	server {
		listen 127.0.0.1:$PORT;
		root $SITE;
		location / {
			fastcgi_pass 127.0.0.1:$FCGI_PORT;
			include /etc/nginx/fastcgi_params;
			fastcgi_param PATH_INFO "";
			fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
		}
		# the client files that the console's client update keeps in site/Content, where GetVersions points endpoints
		location /Content/ {
		}
	}
}
CONF

nginx -e "$SITE/nginx/error.log" -c "$SITE/nginx/nginx.conf" &
NGINX=$!
# ASP.NET loads bin/ from shadow copies: the native SQLite library (System.Data.SQLite) is found on the library path
LD_LIBRARY_PATH="$SITE/Services/bin:$SITE/Console/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" \
	fastcgi-mono-server4 /applications="$APPLICATIONS" /socket=tcp:127.0.0.1:$FCGI_PORT &
FASTCGI=$!
trap 'kill $NGINX $FASTCGI 2>/dev/null' EXIT
trap 'exit 0' INT TERM
echo "Serving http://127.0.0.1:$PORT/Console/Default.aspx, /Services/ImportService.svc and /Services/ManagementService.svc"
wait
