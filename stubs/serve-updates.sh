#!/usr/bin/env bash
# Stand-in for the update location, a web server that can't be had here: serves a folder of
# update zips over HTTP on 127.0.0.1, with python3's http.server doing the work.
# Usage: stubs/serve-updates.sh FOLDER [PORT]    (PORT is 8000 unless given)
exec python3 -m http.server "${2:-8000}" --bind 127.0.0.1 --directory "$1"
