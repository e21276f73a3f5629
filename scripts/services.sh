# Sourced by verify.sh and start.sh: starts MariaDB (DDP database) and the SQL Server stand-in
# with private data under $run, loads the schemas and sample data, and stops both on exit.
top=${top:-$PWD}
data=$top/004_SydaNo/data
mkdir -p "$run/mysql" "$run/sql"
pids=""
trap 'kill $pids 2>/dev/null' EXIT INT TERM
if [ ! -d "$run/mysql/mysql" ]; then
  mariadb-install-db --no-defaults --datadir="$run/mysql" --user=root --auth-root-authentication-method=normal >/dev/null
fi
mariadbd --no-defaults --datadir="$run/mysql" --user=root --port=3307 --bind-address=127.0.0.1 \
  --socket="$run/mysql.sock" --sql-mode=ANSI_QUOTES >"$run/mysql.log" 2>&1 &
pids="$pids $!"
for i in $(seq 60); do mariadb --no-defaults -uroot --socket="$run/mysql.sock" -e "select 1" >/dev/null 2>&1 && break; sleep 0.5; done
mariadb --no-defaults -uroot --socket="$run/mysql.sock" -e 'DROP DATABASE IF EXISTS "PUBLIC"' --init-command="SET sql_mode='ANSI_QUOTES'"
cat "$data/DDP.sql" "$data/sample-DDP.sql" | mariadb --no-defaults -uroot --socket="$run/mysql.sock" --init-command="SET sql_mode='ANSI_QUOTES'"
mariadb --no-defaults -uroot --socket="$run/mysql.sock" -e "CREATE USER IF NOT EXISTS 'ddp'@'localhost'; GRANT ALL ON \`PUBLIC\`.* TO 'ddp'@'localhost';"
cat > "$run/odbc.ini" <<INI
[DDP]
Driver = MariaDB Unicode
Server = 127.0.0.1
Port = 3307
Database = PUBLIC
InitStmt = SET sql_mode='ANSI_QUOTES'
INI
export ODBCINI=$run/odbc.ini
for db in Winscribe DPInstructions; do
  rm -f "$run/sql/$db.db"
  python3 -c 'import sqlite3,sys; c=sqlite3.connect(sys.argv[1]); [c.executescript(open(f).read()) for f in sys.argv[2:]]; c.commit()' \
    "$run/sql/$db.db" "$data/$db.sql" "$data/sample-$db.sql"
done
dotnet "$top/stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll" 14330 "$run/sql" >"$run/sqlserver.log" 2>&1 &
pids="$pids $!"
export SAMPLE_DATA=$data
# SydaNo runs under its own workstation name; a private X authority file whose display
# cookie holds for any host name keeps the display open to it.
[ -z "$DISPLAY" ] || cookie=$(xauth nlist "$DISPLAY" 2>/dev/null | sed 's/^..../ffff/')
if [ -n "$cookie" ]; then
  echo "$cookie" | xauth -q -f "$run/Xauthority" nmerge - 2>/dev/null
  export XAUTHORITY=$run/Xauthority
fi
# Office 365 / Graph / BigHand stand-in: a CA and a server certificate for the mail hosts, which
# Mono trusts through a private XDG_CONFIG_HOME; mail lands in $run/mail.
if [ ! -f "$run/server.pfx" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -keyout "$run/ca.key" -out "$run/ca.crt" -days 30 -subj "/CN=Stand-in CA" 2>/dev/null
  openssl req -newkey rsa:2048 -nodes -keyout "$run/server.key" -out "$run/server.csr" -subj "/CN=stand-in" 2>/dev/null
  printf 'subjectAltName=DNS:smtp.office365.com,DNS:login.microsoftonline.com,DNS:graph.microsoft.com\nextendedKeyUsage=serverAuth\n' >"$run/san.ext"
  openssl x509 -req -in "$run/server.csr" -CA "$run/ca.crt" -CAkey "$run/ca.key" -CAcreateserial -out "$run/server.crt" -days 30 -extfile "$run/san.ext" 2>/dev/null
  openssl pkcs12 -export -out "$run/server.pfx" -inkey "$run/server.key" -in "$run/server.crt" -passout pass: 
fi
export XDG_CONFIG_HOME=$run
cert-sync --user "$run/ca.crt" >/dev/null
export MAIL_OUT=$run/mail
OPENSSL_CONF=$top/stubs/Office365/openssl.cnf dotnet "$top/stubs/Office365/bin/Debug/net10.0/Office365.dll" "$MAIL_OUT" "$run/server.pfx" >"$run/office365.log" 2>&1 &
pids="$pids $!"
sleep 2
