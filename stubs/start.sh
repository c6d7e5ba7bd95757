#!/usr/bin/env bash
# Stand-in for the host: builds, lays out the site in site/ (the add-on's views and assemblies with the host
# stand-in's own files), makes the database if there is none, and serves it with fastcgi-mono-server4 behind
# nginx on 127.0.0.1.
#   bash stubs/start.sh          start (port: BRIBENO_PORT, default 8080)
#   bash stubs/start.sh stop     stop
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
site=${BRIBENO_SITE:-$root/site}
port=${BRIBENO_PORT:-8080}
fcgi=$((port + 1000))

stop() {
    [ -f "$site/nginx.pid" ] && kill "$(cat "$site/nginx.pid")" 2>/dev/null || true
    [ -f "$site/fastcgi.pid" ] && kill "$(cat "$site/fastcgi.pid")" 2>/dev/null || true
    rm -f "$site/nginx.pid" "$site/fastcgi.pid"
}
if [ "${1:-}" = stop ]; then stop; exit 0; fi
stop

dotnet build "$root/BribeNo.slnx" -nologo -v q >/dev/null
mkdir -p "$site/bin" "$site/App_Data" "$site/logs"
cp -r "$root"/BribeNo/*.aspx "$root"/stubs/web/* "$site/"
for p in BribeNo BribeNo.Extension BribeNo.Repository; do
    cp "$root/$p"/bin/Debug/net48/*.dll "$root/$p"/bin/Debug/net48/*.repository.xml "$site/bin/" 2>/dev/null || true
done
[ -f "$site/App_Data/exact.db" ] || bash "$root/stubs/makedb.sh" "$site/App_Data/exact.db"

cat > "$site/nginx.conf" <<CONF
daemon on;
pid $site/nginx.pid;
error_log $site/logs/nginx-error.log;
events {}
http {
    access_log off;
    include /etc/nginx/mime.types;
    client_max_body_size 10m;
    server {
        listen 127.0.0.1:$port;
        root $site;
        index BribeNoSections.aspx;
        location ~ \.(js|css|svg|png)\$ { }
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_index BribeNoSections.aspx;
            fastcgi_pass 127.0.0.1:$fcgi;
        }
    }
}
CONF
MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:$fcgi \
    > "$site/logs/fastcgi.log" 2>&1 &
echo $! > "$site/fastcgi.pid"
nginx -c "$site/nginx.conf"
for i in $(seq 1 60); do
    [ "$(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$port/BribeNoLicense.aspx")" = 200 ] && break
    sleep 0.5
done
echo "Serving http://127.0.0.1:$port/BribeNoSections.aspx"
