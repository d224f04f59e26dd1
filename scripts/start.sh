#!/bin/bash
# Builds the site, lays out the application root in run/, creates the database when there is none,
# and starts the SQL Server stand-in, Mono's FastCGI server and nginx on 127.0.0.1.
# PORT (default 8080) is the site's port, FCGI_PORT (default PORT + 1000) the FastCGI server's,
# SQLPORT (default the one in web.config) the database's, DB the database file (default
# run/Travel_System_Centralized.db).
# scripts/stop.sh stops them.
set -e
top=$(cd "$(dirname "$0")/.." && pwd)
run=$top/run
port=${PORT:-8080}
fcgiport=${FCGI_PORT:-$((port + 1000))}
sqlport=${SQLPORT:-$(grep -o 'Data Source=127.0.0.1,[0-9]*' "$top/web.config" | cut -d, -f2)}
"$top/scripts/stop.sh" 2>/dev/null || true
dotnet build "$top/src/App.vbproj" -c Release -nologo -v q
dotnet build "$top/stubs/SqlServer/SqlServer.vbproj" -c Release -nologo -v q -o "$run/sqlserver"
mkdir -p "$run/site/bin" "$run/logs"
ln -sfn "$top/src" "$run/site/Admin"
sed "s/Data Source=127.0.0.1,[0-9]*/Data Source=127.0.0.1,$sqlport/" "$top/web.config" > "$run/site/web.config"
cp "$top/src/bin/Release/net48/App.dll" "$run/site/bin/"
dotnet "$run/sqlserver/SqlServer.dll" "$sqlport" "${DB:-$run/Travel_System_Centralized.db}" "$top/db/Travel_System_Centralized.sql" > "$run/logs/sqlserver.log" 2>&1 &
echo $! > "$run/sqlserver.pid"
PATH="$top/stubs:$PATH" MONO_IOMAP=all fastcgi-mono-server4 /applications=/:"$run/site" /socket=tcp:127.0.0.1:$fcgiport /printlog=false > "$run/logs/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/logs/nginx-error.log;
events { }
http {
	access_log off;
	client_body_temp_path $run/logs;
	fastcgi_temp_path $run/logs;
	server {
		listen 127.0.0.1:$port;
		location / {
			include /etc/nginx/fastcgi_params;
			fastcgi_param SCRIPT_FILENAME $run/site\$fastcgi_script_name;
			fastcgi_param PATH_INFO "";
			fastcgi_pass 127.0.0.1:$fcgiport;
		}
	}
}
CONF
nginx -c "$run/nginx.conf" > "$run/logs/nginx.log" 2>&1 &
for i in $(seq 60); do
	curl -sf -o /dev/null "http://127.0.0.1:$port/Admin/login.aspx" && break
	sleep 1
done
echo "site: http://127.0.0.1:$port/Admin/ClientContactlist.aspx"
