#!/usr/bin/env bash
# Starts what the program and the tests need on this machine, when it is not running yet:
# MariaDB with the shipped database scripts, the control-panel stand-in (port 8642) and the mail
# stand-in (port 2587). Sourced by test.sh and start.sh after the build.
here=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
listening() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
if ! mysqladmin ping --silent >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mysqld_safe --user=mysql >/dev/null 2>&1 &)
  for i in $(seq 60); do mysqladmin ping --silent >/dev/null 2>&1 && break; sleep 1; done
fi
for sql in "$here"/IPSupport/database/*.sql; do
  [ -f "$sql" ] && mysql -uroot < "$sql"
done
if ! listening 8642; then
  (mono "$here/stubs/ControlPanel/bin/Debug/ControlPanel.exe" port=8642 data=/var/lib/standin-cpanel \
     "db=Server=127.0.0.1;Uid=talderex;Pwd=talderex" mirror=srv_remote_tables >/tmp/standin-cpanel.log 2>&1 &)
  for i in $(seq 30); do listening 8642 && break; sleep 1; done
fi
bash "$here/stubs/mail/start-mail.sh"
# The program lower-cases the server path (ipnpath serverpath) before it writes there: each folder
# on the way to a root whose name has capitals gets a lower-case link beside it, so that the
# lower-cased path names the same folder (a stray lower-case tree in this checkout is replaced).
lowerLinks() {
  local at="" part parts
  IFS=/ read -ra parts <<< "${1#/}"
  for part in "${parts[@]}"; do
    if [ "${part,,}" != "$part" ] && [ ! -L "$at/${part,,}" ]; then
      case "$at/" in "$here"/*) rm -rf "${at:?}/${part,,}";; esac
      [ -e "$at/${part,,}" ] || ln -s "$part" "$at/${part,,}"
    fi
    at="$at/$part"
  done
}
# The program's folders (RootPath is the folder of the running exe): tools (with the Scripts folder
# that the workbench writes to), backups, the server folder with the sync folders that the file
# manager writes to (and the one that the sync tool's Upload writes its scripts to), and the
# database tools under ServerPathDBS\bin with the backup certificate (SSLKey).
for root in "$here/IPSupport/src/bin/Debug" "$here/tests/bin/Debug"; do
  mkdir -p "$root"/{tools/Scripts,backup,server/ipdatasync/{uploadClient/dumpexportrsync,downloadClient},dbs/bin}
  lowerLinks "$root"
  for tool in mysqldump mysql openssl; do ln -sf "$(command -v $tool)" "$root/dbs/bin/$tool.exe"; done
  if [ ! -f "$root/talderexssl.pem" ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=talderex backup" \
      -keyout "$root/ssl.key" -out "$root/ssl.crt" 2>/dev/null
    cat "$root/ssl.crt" "$root/ssl.key" > "$root/talderexssl.pem" && rm "$root/ssl.crt" "$root/ssl.key"
    cp "$root/talderexssl.pem" "$root/dbs/bin/"
  fi
done
# The file manager's web folders: the version list's SystemPath rows, with their sync folders.
for web in $(sed -n '/<fldDescription>SystemPath</{n;s/.*<fldValue>\(.*\)<\/fldValue>.*/\1/p}' "$here/IPSupport/settings/versionT2.xml"); do
  mkdir -p "$web"ipdatasync/{uploadClient,downloadClient}
done
export MONO_IOMAP=all LANG=en_GB.UTF-8
# Windows names its system volume in SystemDrive (galreniaSystemPara reads that volume's serial);
# on Linux that is the root.
export SystemDrive=/
