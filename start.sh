#!/usr/bin/env bash
# Starts the refund request page on a new machine: installs what it needs, builds the site,
# creates the database from db/schema.sql and db/sample.sql, starts PostgreSQL, the FastCGI
# server and nginx on 127.0.0.1:$PORT (8088), and prints the sign-in address and sample links.
set -euo pipefail
cd "$(dirname "$0")"
site=$PWD/site port=${PORT:-8088}
packages=(mono-runtime mono-devel mono-fastcgi-server4 nginx-light postgresql curl llvm-14)
if ! dpkg -s "${packages[@]}" >/dev/null 2>&1; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q --no-install-recommends "${packages[@]}"
fi

dotnet build stubs/SignIn/SignIn.vbproj -nologo -v q
dotnet build src/App.vbproj -nologo -v q

cluster=$(ls /etc/postgresql | sort -n | tail -1)
pg_ctlcluster "$cluster" main start 2>/dev/null || true
su postgres -c "psql -qc \"DO \\\$\\\$ BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'cas') THEN CREATE ROLE cas LOGIN PASSWORD 'cas'; END IF; END \\\$\\\$\""
su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'cas'\"" | grep -q 1 || su postgres -c "createdb -O cas cas"
PGOPTIONS=--client-min-messages=warning PGPASSWORD=cas psql -h 127.0.0.1 -U cas -d cas -q -v ON_ERROR_STOP=1 -f db/schema.sql -f db/sample.sql

mkdir -p "$site/tmp"
cat > "$site/nginx.conf" <<CONF
user root;
worker_processes 1;
pid $site/nginx.pid;
error_log $site/nginx-error.log;
events {}
http {
  access_log off;
  client_body_temp_path $site/tmp;
  fastcgi_temp_path $site/tmp;
  server {
    listen 127.0.0.1:$port;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME $site\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:9009;
    }
  }
}
CONF
for pidfile in "$site/fastcgi.pid" "$site/nginx.pid"; do
  [ -f "$pidfile" ] && kill "$(cat "$pidfile")" 2>/dev/null || true
done
sleep 1
nohup fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:9009 > "$site/fastcgi.log" 2>&1 &
echo $! > "$site/fastcgi.pid"
nginx -c "$site/nginx.conf"

base=http://127.0.0.1:$port
for _ in $(seq 60); do curl -sf -o /dev/null "$base/SignIn.aspx" && break; sleep 1; done
page="$base/Collection/RefundRequestView.aspx?oucode=OU1&Cmodule=NS&module=Billing"
cat <<LINKS
Sign in (user code, hospital code H01): $base/SignIn.aspx
In-patient bill, cash:   $page&bmcslno=IP1001&bmno=BL/1001&Pt_No=PT100&billtype=Billing&amount=1320&cacr=C&ipno=IP100&patientCollected=1320&billDate=10/12/2026
In-patient bill, credit: $page&bmcslno=IP1002&bmno=BL/1002&Pt_No=PT200&billtype=Billing&amount=500&cacr=R&ipno=IP090&patientCollected=0&billDate=24/11/2026
Out-patient bill, cash:  $page&bmcslno=OP5001&bmno=OP/5001&Pt_No=PT300&billtype=OP%20Billing&amount=350&cacr=C&ipno=&patientCollected=350&billDate=12/12/2026
Advance:                 $page&bmcslno=AD7001&bmno=AD/7001&Pt_No=PT100&billtype=ADV&amount=1000&cacr=C&ipno=IP100&patientCollected=1000&billDate=08/12/2026
LINKS
