#!/bin/bash
# Starts the page's host on this machine: PostgreSQL (with orafce, for the Oracle server) holding the schema,
# Mono's fastcgi server on src/ with the stand-ins of stubs/, and nginx in front; prints the page's address.
# An earlier start's servers are stopped first; the database and its rows are kept.
set -e
cd "$(dirname "$0")"
root=$PWD run=/tmp/pending-advance-refunds pg=/usr/lib/postgresql/15/bin
mkdir -p $run && chown postgres $run
for name in nginx fastcgi; do
    [ -f $run/$name.pid ] && kill "$(cat $run/$name.pid)" 2>/dev/null && sleep 1
    rm -f $run/$name.pid
done

[ -d $run/pgdata ] || runuser -u postgres -- $pg/initdb -D $run/pgdata -U postgres --auth=trust >/dev/null
runuser -u postgres -- $pg/pg_ctl -D $run/pgdata status >/dev/null ||
    runuser -u postgres -- $pg/pg_ctl -D $run/pgdata -o "-h 127.0.0.1 -p 55432 -k $run" -l $run/postgres.log -w start >/dev/null
psql="psql -h 127.0.0.1 -p 55432 -U postgres -q -v ON_ERROR_STOP=1"
if [ -z "$($psql -tAc "SELECT 1 FROM pg_database WHERE datname = 'cas'")" ]; then
    $psql -c "CREATE DATABASE cas"
    $psql -d cas -f src/App_Data/schema.sql
fi

cp stubs/SignIn.aspx src/SignIn.aspx
PATH=$root/stubs:$PATH setsid fastcgi-mono-server4 /applications=/:$root/src /socket=tcp:127.0.0.1:9086 \
    >$run/fastcgi.log 2>&1 </dev/null &
echo $! >$run/fastcgi.pid

cat >$run/nginx.conf <<CONF
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
    access_log off;
    client_body_temp_path $run/body;
    client_body_buffer_size 4m;
    server {
        listen 127.0.0.1:8086;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:9086;
        }
    }
}
CONF
nginx -c $run/nginx.conf

for i in $(seq 120); do
    [ "$(curl -s -o /dev/null -w '%{http_code}' http://127.0.0.1:8086/SignIn.aspx)" = 200 ] && break
    sleep 1
done
echo "Pending Advance Refund: http://127.0.0.1:8086/Collection/PendingAdvanceRefunds.aspx"
