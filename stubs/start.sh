#!/bin/bash
# Starts every stand-in with fresh seed data: the directory (slapd) and the rtc databases (TDS
# stand-in in front of PostgreSQL).
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
bash "$HERE/ldap/start.sh"
bash "$HERE/tds/start.sh"
