#!/bin/bash
# Directory stand-in: starts Debian's slapd on 127.0.0.1:389 with its own config and a fresh copy
# of the seed data (any running copy of it is stopped first). State lives in $LDAP_STATE.
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
STATE=${LDAP_STATE:-/tmp/rtc-ldap}
[ -f "$STATE/slapd.pid" ] && kill "$(cat "$STATE/slapd.pid")" 2>/dev/null && sleep 1
rm -rf "$STATE" && mkdir -p "$STATE/conf" "$STATE/data"
sed -e "s#@STATE@#$STATE#g" -e "s#@HERE@#$HERE#g" "$HERE/slapd.ldif" > "$STATE/slapd.ldif"
slapadd -n 0 -F "$STATE/conf" -l "$STATE/slapd.ldif"
slapadd -n 1 -F "$STATE/conf" -l "$HERE/seed.ldif"
slapd -F "$STATE/conf" -h "ldap://127.0.0.1:389/"
for i in $(seq 20); do ldapsearch -x -H ldap://127.0.0.1 -b dc=corp,dc=example -s base dn >/dev/null 2>&1 && exit 0; sleep 0.5; done
echo "slapd did not start" >&2; exit 1
