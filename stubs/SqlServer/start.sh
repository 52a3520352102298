#!/usr/bin/env bash
# Starts the SQL Server stand-in in the foreground: bash stubs/SqlServer/start.sh [port] [datadir]
# The solution build makes the program; this only runs it. The data folder starts empty each time, then
# every */db/<Database>[.<anything>].sql script of the repository (paths sorted) is loaded into <Database>.
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
root="$(cd "$here/../.." && pwd)"
exe=$(ls -t "$here"/bin/*/net48/SqlServer.exe 2>/dev/null | head -1 || true)
[ -n "$exe" ] || { echo "stubs/SqlServer is not built: dotnet build Enterprise.sln" >&2; exit 1; }
port="${1:-$(sed -n 's/.*key="Port" value="\([0-9]*\)".*/\1/p' "$exe.config")}"
data="${2:-$here/data}"
mkdir -p "$data"
rm -f "$data"/*.sqlite "$data"/*.sqlite-wal "$data"/*.sqlite-shm
cd "$root"
scripts=()
while IFS= read -r f; do scripts+=("$root/$f"); done < <(LC_ALL=C ls -1 */db/*.sql 2>/dev/null || true)
exec mono "$exe" "$port" "$data" "${scripts[@]}"
