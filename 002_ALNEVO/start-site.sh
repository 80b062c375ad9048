#!/usr/bin/env bash
# Builds the site and serves it at http://127.0.0.1:54141/ with fastcgi-mono-server4 (Mono's ASP.NET)
# behind nginx. Options: --no-build (serve what is built), stop (stop what this script started).
# First option --sql: the same site with appSettings UseSql (SQL Server stand-in) at http://127.0.0.1:54142/, from
# /tmp/alnevo-sql-site/site: links to the site's files, its own web.config, and Database/LocalInformation.mdf made once.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
site="$here/src" run=/tmp/alnevo-site port=54141
[ "$1" = --sql ] && { shift; run=/tmp/alnevo-sql-site port=54142; }
stop() { for f in "$run/nginx.pid" "$run/fastcgi.pid"; do [ -f "$f" ] && kill "$(cat "$f")" 2>/dev/null; rm -f "$f"; done; return 0; }
stop
[ "$1" = stop ] && exit 0
[ "$1" = --no-build ] || dotnet build "$site/ALNEVO.csproj" -nologo -v q
mkdir -p "$run"
if [ $port = 54142 ]; then
    mkdir -p "$run/site/Database" "$run/site/LogDirectory"
    for f in "$site"/*; do case "${f##*/}" in web.config|Database|LogDirectory) ;; *) ln -sfn "$f" "$run/site/" ;; esac; done
    sed -e 's#"UseSql" value=""#"UseSql" value="yes"#; s#"MaximumAttachmentSize" value=""#"MaximumAttachmentSize" value="2"#' -e \
        's#connectionString="[^"]*"#connectionString="Data Source=(LocalDB)\\MSSQLLocalDB;AttachDbFilename=|ApplicationFolder|Database\\LocalInformation.mdf;Integrated Security=True"#' \
        "$site/web.config" >"$run/site/web.config"
    site="$run/site"
    [ -f "$site/Database/LocalInformation.mdf" ] ||
        sed -Ef "$here/../stubs/SqlClient/ToSqlite.sed" "$here/../database/LocalInformationSql.sql" | sqlite3 "$site/Database/LocalInformation.mdf"
fi
rm -f "$run/fastcgi.sock"
MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$site" /socket=unix /filename="$run/fastcgi.sock" \
    </dev/null >"$run/fastcgi.log" 2>&1 &
echo $! >"$run/fastcgi.pid"
sed "s|@SITE@|$site|g; s|@RUN@|$run|g; s|@PORT@|$port|g" "$here/nginx.conf" >"$run/nginx.conf"
nginx -c "$run/nginx.conf"
for i in $(seq 60); do
    curl -sf -o /dev/null "http://127.0.0.1:$port/Help.aspx" && { echo "Site at http://127.0.0.1:$port/LIS.aspx"; exit 0; }
    sleep 1
done
echo "The site did not answer; see $run/fastcgi.log" >&2; exit 1
