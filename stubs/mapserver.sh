#!/usr/bin/env bash
# Stand-in for the map server that Install Maps! fetches from: Debian's pyftpdlib on
# 127.0.0.1 port 21, with the user and password that Form1 sends, serving maps/basicGCmaps.zip,
# a small zip made here. Points ftp.mapserver.example at this machine, runs the command it is
# given beside the server (MAPSERVER_ROOT names the served folder), then stops the server.
set -u
grep -q '^127\.0\.0\.1 ftp\.mapserver\.example$' /etc/hosts || echo '127.0.0.1 ftp.mapserver.example' >> /etc/hosts
export MAPSERVER_ROOT=$(mktemp -d)
mkdir "$MAPSERVER_ROOT/maps"
echo "Basic GC maps" > "$MAPSERVER_ROOT/basicGCmaps.txt"
/usr/bin/python3 -m zipfile -c "$MAPSERVER_ROOT/maps/basicGCmaps.zip" "$MAPSERVER_ROOT/basicGCmaps.txt"
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 21 -u FTP_USERNAME -P FTP_PASSWORD -d "$MAPSERVER_ROOT" \
    > "$MAPSERVER_ROOT.log" 2>&1 &
pid=$!
trap 'kill $pid' EXIT
for _ in $(seq 50); do
    (echo > /dev/tcp/127.0.0.1/21) 2>/dev/null && break
    sleep 0.2
done
"$@"
