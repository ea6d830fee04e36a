#!/bin/bash
# Builds the site, starts MariaDB (data in .run/db), the Mono host and nginx, and prints the page's address.
# ./stop.sh stops what it started.
set -e
cd "$(dirname "$0")"
root=$PWD
run=$root/.run
mkdir -p "$run"

dotnet build src/App.vbproj -nologo -v q
[ -f src/node_modules/jquery/dist/jquery.min.js ] || npm install --prefix src --no-save --no-package-lock jquery@3.7.1

[ -d "$run/db" ] || mariadb-install-db --datadir="$run/db" --user=root > "$run/db-install.log" 2>&1
mariadbd --datadir="$run/db" --user=root --socket="$run/db.sock" --port=3307 --bind-address=127.0.0.1 > "$run/db.log" 2>&1 &
echo $! > "$run/db.pid"
for i in $(seq 60); do mariadb-admin --socket="$run/db.sock" ping > /dev/null 2>&1 && break; sleep 1; done
if ! mariadb --socket="$run/db.sock" -e 'USE cas' 2> /dev/null; then
    mariadb --socket="$run/db.sock" -e "CREATE DATABASE cas;
        CREATE USER 'cas'@'localhost' IDENTIFIED BY 'cas'; GRANT ALL ON cas.* TO 'cas'@'localhost';
        CREATE USER 'cas'@'%' IDENTIFIED BY 'cas'; GRANT ALL ON cas.* TO 'cas'@'%';"
    mariadb --socket="$run/db.sock" cas < src/App_Data/schema.sql
fi

PATH=$root/stubs:$PATH fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9088 > "$run/host.log" 2>&1 &
echo $! > "$run/host.pid"
cat > "$run/nginx.conf" <<CONF
user root;
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
    access_log off;
    client_body_temp_path $run/nginx-body;
    fastcgi_temp_path $run/nginx-fastcgi;
    server {
        listen 127.0.0.1:8088;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9088;
        }
    }
}
CONF
nginx -c "$run/nginx.conf"

url=http://127.0.0.1:8088/tvpharmacydispensing.aspx
for i in $(seq 120); do
    [ "$(curl -s -o /dev/null -w '%{http_code}' "$url")" = 302 ] && { echo "$url"; exit 0; }
    sleep 1
done
echo "the page did not answer; see $run/host.log" >&2
exit 1
