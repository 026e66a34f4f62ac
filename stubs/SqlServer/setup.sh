#!/bin/bash
# Stands in for a SQL Server install: MariaDB (the engine behind stubs/SqlServer), its login
# and database, and the ODBC driver "SQL Server" (FreeTDS) with a DSN that reaches the stand-in.
# Usage: setup.sh [port] [database] [user] [password] [dsn]
#   defaults: 14330 LockView lockview lockview LockView5-Main
set -e
PORT=${1:-14330}; DB=${2:-LockView}; DBUSER=${3:-lockview}; DBPASS=${4:-lockview}; DSN=${5:-LockView5-Main}

if ! command -v mariadbd >/dev/null || ! dpkg -s tdsodbc unixodbc freetds-bin >/dev/null 2>&1; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mariadb-server tdsodbc unixodbc freetds-bin >/dev/null
fi

# SQL Server compares names without regard to case; so must MariaDB.
cat > /etc/mysql/mariadb.conf.d/90-sqlserver-standin.cnf <<EOF
[mysqld]
lower_case_table_names = 1
character-set-server = utf8mb4
collation-server = utf8mb4_general_ci
bind-address = 127.0.0.1
EOF
if mysqladmin -uroot status >/dev/null 2>&1 && [ "$(mysql -uroot -N -e 'select @@lower_case_table_names')" != 1 ]; then
  service mariadb stop >/dev/null 2>&1 || mysqladmin -uroot shutdown
fi
if ! mysqladmin -uroot status >/dev/null 2>&1; then
  (service mariadb start || (mysqld_safe >/dev/null 2>&1 &)) >/dev/null 2>&1 || true
  for i in $(seq 1 30); do mysqladmin -uroot status >/dev/null 2>&1 && break; sleep 1; done
fi
mysql -uroot <<EOF
CREATE DATABASE IF NOT EXISTS \`$DB\`;
CREATE USER IF NOT EXISTS '$DBUSER'@'localhost' IDENTIFIED BY '$DBPASS';
CREATE USER IF NOT EXISTS '$DBUSER'@'127.0.0.1' IDENTIFIED BY '$DBPASS';
GRANT ALL PRIVILEGES ON *.* TO '$DBUSER'@'localhost' WITH GRANT OPTION;
GRANT ALL PRIVILEGES ON *.* TO '$DBUSER'@'127.0.0.1' WITH GRANT OPTION;
FLUSH PRIVILEGES;
EOF

# The ODBC driver under the names the program's DSNs give, and one DSN for the stand-in.
DRV=$(dpkg -L tdsodbc | grep '/libtdsodbc.so$' | head -1)
for name in "SQL Server" "SQL Server Native Client 11.0" "ODBC Driver 17 for SQL Server"; do
  printf '[%s]\nDescription=FreeTDS for the SQL Server stand-in\nDriver=%s\nUsageCount=1\n' "$name" "$DRV" \
    | odbcinst -i -d -r >/dev/null
done
printf '[%s]\nDriver=SQL Server\nServer=127.0.0.1\nPort=%s\nDatabase=%s\nTDS_Version=7.4\nClientCharset=UTF-8\n' "$DSN" "$PORT" "$DB" \
  | odbcinst -i -s -l -r >/dev/null
# The tables that no code of the program creates (022's Schema/LockView.sql, T-SQL), run through
# the stand-in with FreeTDS's tsql when the database has no DbKeys table yet.
if [ -z "$(mysql -uroot -N -e "SELECT 1 FROM information_schema.TABLES WHERE LOWER(TABLE_SCHEMA)=LOWER('$DB') AND LOWER(TABLE_NAME)='dbkeys'")" ]; then
  ROOT=$(cd "$(dirname "$0")/../.." && pwd)
  EXE=$ROOT/stubs/SqlServer/bin/Debug/SqlServer.exe
  [ -f "$EXE" ] || dotnet build -v q "$ROOT/stubs/SqlServer/SqlServer.vbproj" >/dev/null
  SRV=""
  if ! (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null; then
    mono "$EXE" "$PORT" >/dev/null 2>&1 & SRV=$!
    for i in $(seq 1 30); do (echo > /dev/tcp/127.0.0.1/$PORT) 2>/dev/null && break; sleep 1; done
  fi
  ERR=$(TDSVER=7.4 tsql -H 127.0.0.1 -p "$PORT" -U "$DBUSER" -P "$DBPASS" -D "$DB" -o q < "$ROOT/022_ZenteBexlvupdate/src/Schema/LockView.sql" 2>&1 >/dev/null)
  if [ -n "$SRV" ]; then kill "$SRV"; fi
  if [ -n "$ERR" ]; then echo "$ERR" >&2; exit 1; fi
  echo "LockView schema applied"
fi
echo "MariaDB ready (database $DB, login $DBUSER); ODBC DSN $DSN -> 127.0.0.1:$PORT"
