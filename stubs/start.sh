#!/bin/bash
# Starts every stand-in with fresh seed data: the directory (slapd).
set -e
HERE=$(cd "$(dirname "$0")" && pwd)
bash "$HERE/ldap/start.sh"
