#!/usr/bin/env bash
# Stand-in for an installation of the host application: lays out its folders in FOLDER, the
# folder that Localinfo.exe runs from. B_db/ with the database (host-db.sql), B_log/ with this
# month's log database (host-log.sql), B_Html/option/ and B_Html/9/. Existing files are kept.
set -euo pipefail
dir=${1:?usage: lay-host.sh FOLDER}
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$dir/B_db" "$dir/B_log" "$dir/B_Html/option" "$dir/B_Html/9"
db="$dir/B_db/B6ProDB.mdb"
log="$dir/B_log/B_2000-$(date +%Y%m).log"
[ -f "$db" ] || sqlite3 "$db" < "$here/host-db.sql"
[ -f "$log" ] || sqlite3 "$log" < "$here/host-log.sql"
