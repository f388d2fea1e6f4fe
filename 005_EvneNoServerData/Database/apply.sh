#!/bin/sh
# Creates or upgrades an EvneNo PostgreSQL database from the *.sql files beside this script, in name order.
# Run as root: apply.sh [database] [--fresh]   (database: evneno by default; --fresh drops it first)
# Makes the role evneno (password evneno) and the database when missing; the objects belong to evneno.
set -e
export PGOPTIONS="--client-min-messages=warning"
db=${1:-evneno}
dir=$(cd "$(dirname "$0")" && pwd)
admin() { su postgres -c "psql -v ON_ERROR_STOP=1 -q $*"; }

if [ "$2" = "--fresh" ]; then
	echo "DROP DATABASE IF EXISTS \"$db\" WITH (FORCE);" | admin
fi
admin <<SQL
SELECT 'CREATE ROLE evneno LOGIN PASSWORD ''evneno''' WHERE NOT EXISTS (SELECT 1 FROM pg_roles WHERE rolname = 'evneno')\gexec
SELECT 'CREATE DATABASE "$db" OWNER evneno' WHERE NOT EXISTS (SELECT 1 FROM pg_database WHERE datname = '$db')\gexec
SQL
echo "CREATE EXTENSION IF NOT EXISTS citext; CREATE EXTENSION IF NOT EXISTS pgcrypto;" | admin -d "$db"
for f in "$dir"/*.sql; do
	PGPASSWORD=evneno psql -h 127.0.0.1 -U evneno -d "$db" -v ON_ERROR_STOP=1 -q -f "$f"
done
