#!/bin/bash
# Starts what the program needs when it is not running: the local PostgreSQL (Debian's cluster,
# with the role bancos), the database NAME (created and loaded with Bancos/src/Bancos.sql
# through the stand-in when new) and the SQL Server stand-in on 127.0.0.1:PORT.
#   iniciar.sh PORT NAME [nueva]   prints the stand-in's PID when this call started it;
#                                  with "nueva" the database is dropped and made anew first
set -euo pipefail
puerto=$1; base=$2; nueva=${3:-}
aqui=$(cd "$(dirname "$0")" && pwd)
raiz=$(cd "$aqui/../.." && pwd)
export PGPASSWORD=bancos
if ! pg_isready -q -h 127.0.0.1 -p 5432; then
    version=$(pg_lsclusters -h | awk 'NR==1 {print $1}')
    pg_ctlcluster "$version" main start >&2
    for _ in $(seq 30); do pg_isready -q -h 127.0.0.1 -p 5432 && break; sleep 1; done
fi
if [ -z "$(runuser -u postgres -- psql -tAc "SELECT 1 FROM pg_roles WHERE rolname = 'bancos'")" ]; then
    runuser -u postgres -- psql -qc "CREATE ROLE bancos LOGIN SUPERUSER PASSWORD 'bancos'" >&2
fi
if [ "$nueva" = nueva ]; then
    dropdb -h 127.0.0.1 -U bancos --if-exists "$base"
fi
if [ -z "$(psql -h 127.0.0.1 -U bancos -d postgres -tAc "SELECT 1 FROM pg_database WHERE datname = '$base'")" ]; then
    createdb -h 127.0.0.1 -U bancos "$base"
fi
exe="$aqui/bin/Debug/SqlServer.exe"
mono "$exe" --base "$base" --cargar "$raiz/Bancos/src/Bancos.sql" >&2
if ! (exec 3<>"/dev/tcp/127.0.0.1/$puerto") 2>/dev/null; then
    nohup mono "$exe" --puerto "$puerto" --base "$base" > "/tmp/sqlserver-$puerto.log" 2>&1 &
    echo $!
    for _ in $(seq 30); do (exec 3<>"/dev/tcp/127.0.0.1/$puerto") 2>/dev/null && break; sleep 1; done
fi
