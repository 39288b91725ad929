#!/bin/bash
# Installs what is missing, builds the site and starts it on 127.0.0.1:$PORT (default 8080).
# `bash site.sh` leaves it running and prints the page's address; `bash site.sh test` runs the tests against it, then stops it.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
packages="mono-devel mono-fastcgi-server4 nginx-light chromium chromium-driver"
dpkg -s $packages > /dev/null 2>&1 || { apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $packages; }
npm ci
cp node_modules/jquery/dist/jquery.min.js src/App_JScript/jquery-1.12.4.min.js
cp node_modules/ace-builds/src-min-noconflict/{ace,mode-powershell}.js src/App_JScript/
dotnet build src/App.vbproj

PATH=$PWD/stubs:$PATH nohup fastcgi-mono-server4 /applications=/:$PWD/src/ /socket=tcp:127.0.0.1:$((PORT + 1)) > /tmp/site-mono.log 2>&1 &
echo $! > /tmp/site-mono.pid
sed "s|PORT|$PORT|; s|FASTCGI|$((PORT + 1))|; s|ROOT|$PWD|" host/nginx.conf > /tmp/site-nginx.conf
nginx -c /tmp/site-nginx.conf
export SITE=http://127.0.0.1:$PORT
url=$SITE/admin/PowerShellScripts/Validation/editscript.aspx?ScriptName=Sample
for i in $(seq 120); do curl -sf "$url" > /dev/null && break || sleep 1; done
echo "The page: $url"

if [ "$1" = test ]; then
    trap 'kill $(cat /tmp/site-mono.pid); nginx -c /tmp/site-nginx.conf -s stop' EXIT
    dotnet test tests
fi
