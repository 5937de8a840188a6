#!/usr/bin/env bash
# Starts the site with start.sh on 127.0.0.1:$PORT (8090), runs tests/ against it over HTTP and stops it.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
export PORT=${PORT:-8090}
trap '"$root/start.sh" stop' EXIT
"$root/start.sh"
SITE_URL=http://127.0.0.1:$PORT/ dotnet test "$root/tests/Tests.vbproj"
