#!/usr/bin/env bash
# Prepares, in the local PostgreSQL behind the SQL Server stand-in, a KPPPT database for trying the
# update assistant: a login role, the database and its _tabVersion table holding VERSION.
# Usage: bash stubs/SqlServer/datenbank.sh [VERSION]   (default 6.05)
# Settings (environment): KPPPT_DB (KPPPT), KPPPT_USER (kpppt), KPPPT_PASSWORD (kpppt).
set -eu
db=${KPPPT_DB:-KPPPT} user=${KPPPT_USER:-kpppt} pw=${KPPPT_PASSWORD:-kpppt} version=${1:-6.05}
als_postgres() { runuser -u postgres -- psql -qX -v ON_ERROR_STOP=1 "$@"; }

als_postgres -v "user=$user" -v "pw=$pw" -v "db=$db" <<'SQL'
SELECT format('CREATE ROLE %I LOGIN', :'user') WHERE NOT EXISTS (SELECT FROM pg_roles WHERE rolname = :'user') \gexec
SELECT format('ALTER ROLE %I PASSWORD %L', :'user', :'pw') \gexec
SELECT format('CREATE DATABASE %I OWNER %I', :'db', :'user') WHERE NOT EXISTS (SELECT FROM pg_database WHERE datname = :'db') \gexec
SQL

als_postgres -d "$db" -v "user=$user" -v "version=$version" <<'SQL'
SET client_min_messages TO warning;
SET ROLE :"user";
CREATE TABLE IF NOT EXISTS _tabVersion (DBVersion varchar(10));
DELETE FROM _tabVersion;
INSERT INTO _tabVersion (DBVersion) VALUES (:'version');
SQL
echo "Database $db ($user) at version $version"
