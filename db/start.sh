#!/bin/sh
# Starts a local MariaDB (and a CUPS queue for print preview) when none runs, then creates the
# database and its user and loads schema.sql, and sample.sql when the database is new. Run as root.
here=$(cd "$(dirname "$0")" && pwd)
data=/var/tmp/oeupdtcrv-db
if ! mysqladmin --socket=$data.sock ping >/dev/null 2>&1; then
  [ -d $data/mysql ] || mysql_install_db --datadir=$data --user=root >/dev/null 2>&1
  mysqld --no-defaults --user=root --datadir=$data --socket=$data.sock --port=3306 --bind-address=127.0.0.1 >$data.log 2>&1 &
  for i in $(seq 30); do mysqladmin --socket=$data.sock ping >/dev/null 2>&1 && break; sleep 1; done
fi
mysql --socket=$data.sock -uroot -e "use oeupdtcrv" 2>/dev/null || new=1
mysql --socket=$data.sock -uroot <<SQL
CREATE DATABASE IF NOT EXISTS oeupdtcrv CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'oeuser'@'localhost' IDENTIFIED BY 'oepass';
CREATE USER IF NOT EXISTS 'oeuser'@'127.0.0.1' IDENTIFIED BY 'oepass';
GRANT ALL ON oeupdtcrv.* TO 'oeuser'@'localhost';
GRANT ALL ON oeupdtcrv.* TO 'oeuser'@'127.0.0.1';
SQL
mysql --socket=$data.sock -uroot oeupdtcrv <"$here/schema.sql" || exit 1
[ -z "$new" ] || mysql --socket=$data.sock -uroot oeupdtcrv <"$here/sample.sql" || exit 1
if ! lpstat -d 2>/dev/null | grep -q receipts; then
  pgrep -x cupsd >/dev/null || cupsd
  sleep 1
  lpadmin -p receipts -E -v file:///dev/null -m raw 2>/dev/null && lpadmin -d receipts
fi
exit 0
