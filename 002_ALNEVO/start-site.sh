#!/usr/bin/env bash
# Builds the site and serves it at http://127.0.0.1:54141/ with fastcgi-mono-server4 (Mono's ASP.NET)
# behind nginx. Options: --no-build (serve what is built), stop (stop what this script started).
set -e
here="$(cd "$(dirname "$0")" && pwd)"
site="$here/src" run=/tmp/alnevo-site
stop() { for f in "$run/nginx.pid" "$run/fastcgi.pid"; do [ -f "$f" ] && kill "$(cat "$f")" 2>/dev/null; rm -f "$f"; done; return 0; }
stop
[ "$1" = stop ] && exit 0
[ "$1" = --no-build ] || dotnet build "$site/ALNEVO.csproj" -nologo -v q
mkdir -p "$run"
rm -f "$run/fastcgi.sock"
MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$site" /socket=unix /filename="$run/fastcgi.sock" \
    </dev/null >"$run/fastcgi.log" 2>&1 &
echo $! >"$run/fastcgi.pid"
sed "s|@SITE@|$site|g; s|@RUN@|$run|g" "$here/nginx.conf" >"$run/nginx.conf"
nginx -c "$run/nginx.conf"
for i in $(seq 60); do
    curl -sf -o /dev/null "http://127.0.0.1:54141/Help.aspx" && { echo "Site at http://127.0.0.1:54141/LIS.aspx"; exit 0; }
    sleep 1
done
echo "The site did not answer; see $run/fastcgi.log" >&2; exit 1
