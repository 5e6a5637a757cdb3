#!/bin/bash
# rtc database stand-in: starts PostgreSQL on 127.0.0.1:5433 (its own cluster in $RTC_STATE), loads
# a fresh copy of each instance's schema and seed, then starts the TDS stand-in in front of it (any
# running copy of it, found by the process id saved in $RTC_STATE, is stopped first).
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
STATE=${RTC_STATE:-/tmp/rtc-sql}
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)
PSQL="psql -h 127.0.0.1 -p 5433 -U postgres -q -v ON_ERROR_STOP=1"
[ -f "$STATE/tds.pid" ] && kill "$(cat "$STATE/tds.pid")" 2>/dev/null && sleep 1
[ -f "$STATE/pg/postmaster.pid" ] && runuser -u postgres -- "$PGBIN/pg_ctl" -D "$STATE/pg" -m fast stop >/dev/null || true
rm -rf "$STATE" && mkdir -p "$STATE" && chown postgres "$STATE"
runuser -u postgres -- "$PGBIN/initdb" -D "$STATE/pg" -A trust -U postgres -E UTF8 >/dev/null
runuser -u postgres -- "$PGBIN/pg_ctl" -D "$STATE/pg" -o "-h 127.0.0.1 -p 5433 -k $STATE" -l "$STATE/pg.log" -w start >/dev/null
while read -r name port db flavour; do
  [[ -z "$name" || "$name" == \#* ]] && continue
  $PSQL -c "CREATE DATABASE $db"
  files="common $flavour"; [[ $flavour == lync* ]] && files="common lync $flavour"
  for f in $files; do $PSQL -d "$db" -f "$HERE/sql/$f.sql"; done
done < "$HERE/instances"
dotnet build "$HERE/TdsStandIn.vbproj" -v q -nologo >/dev/null
nohup dotnet "$HERE/bin/Debug/net10.0/TdsStandIn.dll" "$HERE/instances" "Host=127.0.0.1;Port=5433;Username=postgres" > "$STATE/tds.log" 2>&1 &
echo $! > "$STATE/tds.pid"
for i in $(seq 40); do grep -q "serving" "$STATE/tds.log" 2>/dev/null && exit 0; sleep 0.5; done
cat "$STATE/tds.log" >&2; exit 1
