#!/usr/bin/env bash
# Stand-in for the update server (not part of the program): on 127.0.0.1 it serves a version.json whose
# "url" names update_package.zip, a zip of the files in package/, both from Python's static file server.
# Usage: bash stubs/update-server/serve.sh [port]   (default 8000)
set -eu
port=${1:-8000}
here=$(cd "$(dirname "$0")" && pwd)
root=$(mktemp -d)
trap 'rm -rf "$root"' EXIT
(cd "$here/package" && python3 -m zipfile -c "$root/update_package.zip" *)
printf '{ "version": "2.0.0", "url": "http://127.0.0.1:%s/update_package.zip" }\n' "$port" > "$root/version.json"
echo "version.json at http://127.0.0.1:$port/version.json"
python3 -m http.server "$port" --bind 127.0.0.1 --directory "$root"
