#!/usr/bin/env bash
# Installs the Debian packages that the build, the tests and the programs need, when missing.
need=""
for p in mono-devel libmono-system-windows-forms4.0-cil xvfb xauth mariadb-server odbc-mariadb unixodbc openssl ca-certificates-mono; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $need
fi
