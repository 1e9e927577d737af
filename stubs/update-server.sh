#!/bin/sh
# Stand-in for the program maker's update server: serves stubs/update-server/ (Update.dat naming
# a newer version, 2.2.0, and its zip) over HTTP on 127.0.0.1 until stopped. start.sh points
# AIFP.ini's "Update Server" at http://127.0.0.1:${AIFP_UPDATE_PORT:-8765}, which is where this
# serves by default.  Usage: sh stubs/update-server.sh [port]
set -eu
cd "$(dirname "$0")/update-server"
exec python3 -m http.server --bind 127.0.0.1 "${1:-${AIFP_UPDATE_PORT:-8765}}"
