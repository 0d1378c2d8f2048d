#!/usr/bin/env bash
# Starts what the program and the tests need on this machine, when it is not running yet:
# MariaDB with the shipped database script. Sourced by test.sh and start.sh.
here=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
if ! mysqladmin ping --silent >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mysqld_safe --user=mysql >/dev/null 2>&1 &)
  for i in $(seq 60); do mysqladmin ping --silent >/dev/null 2>&1 && break; sleep 1; done
fi
for sql in "$here"/003_IPSupport/database/*.sql; do
  [ -f "$sql" ] && mysql -uroot < "$sql"
done
export MONO_IOMAP=all
