#!/usr/bin/env bash
# Prepares this machine for the update assistant and runs a command in it.
# - installs what a new machine lacks (Mono, Xvfb, PostgreSQL: Debian's packages) and starts PostgreSQL;
# - builds the program and the stand-ins in stubs/ (Windows Installer, Notepad, SQL Server);
# - starts the SQL Server stand-in and prepares the KPPPT database (datenbank.sh) where it is missing;
# - runs the command with the stand-ins on PATH, MONO_IOMAP=all for the program's backslash paths,
#   Tmp (the program's log folder) and the machine name in capitals, in a UTS namespace of its own.
#   Mono resolves the machine's own name, spelt as the system spells it, to its network interfaces
#   rather than to loopback, where the stand-in listens; SqlClient asks for the server name in lower
#   case, so with the name in capitals "VM\KPPPT" reaches the stand-in as on Windows.
# Usage: bash stubs/umgebung.sh COMMAND [ARGS...]
set -eu
cd "$(dirname "$0")/.."
pakete="mono-runtime libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil libmono-system-runtime-serialization4.0-cil libmono-system-xml-linq4.0-cil libmono-system-net-http4.0-cil xvfb xauth postgresql"
if ! dpkg -s $pakete >/dev/null 2>&1; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q $pakete
fi
# A server ended together with the session that started it can leave its socket lock behind, naming
# a process that is not yet gone; PostgreSQL then refuses to start.
pg_isready -q || rm -f /var/run/postgresql/.s.PGSQL.*.lock
service postgresql start >/dev/null
getent hosts "$(hostname)" >/dev/null || echo "127.0.0.1 $(hostname)" >> /etc/hosts

for projekt in src stubs/Msiexec stubs/Notepad stubs/SqlServer; do dotnet build -nologo -v q -clp:NoSummary "$projekt"; done
chmod +x stubs/bin/*.exe

if ! pgrep -f "stubs/bin/SqlServer.exe" >/dev/null; then
  nohup mono stubs/bin/SqlServer.exe > "${TMPDIR:-/tmp}/SqlServer.log" 2>&1 &
  for i in $(seq 50); do (: > /dev/tcp/127.0.0.1/${SQLSERVER_PORT:-1433}) 2>/dev/null && break; sleep 0.2; done
fi
if [ -z "$(echo "SELECT 1 FROM pg_database WHERE datname = :'db'" | runuser -u postgres -- psql -tAX -v db="${KPPPT_DB:-KPPPT}")" ]; then
  bash stubs/SqlServer/datenbank.sh
fi

export MONO_IOMAP=all Tmp="${TMPDIR:-/tmp}" PATH="$PWD/stubs/bin:$PATH"
exec unshare --uts sh -c 'hostname "$1"; shift; exec "$@"' sh "$(hostname | tr a-z A-Z)" "$@"
