#!/bin/bash
# Installa e avvia ciò che servono i test e l'esempio: Mono, MariaDB (al posto di SQL Server,
# con l'utente del DbConfig.xml del drive) e Xvfb (al posto di un desktop, display :99).
set -e
apt-get update
DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete mariadb-server xvfb x11-utils
if ! mariadb-admin ping >/dev/null 2>&1; then
  service mariadb start || (mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld && (mariadbd-safe >/dev/null 2>&1 &) && sleep 5)
fi
for i in $(seq 30); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
mariadb -e "CREATE USER IF NOT EXISTS 'sdimport'@'127.0.0.1' IDENTIFIED BY 'sdimport'; GRANT ALL PRIVILEGES ON *.* TO 'sdimport'@'127.0.0.1' WITH GRANT OPTION; FLUSH PRIVILEGES;"
if ! xdpyinfo -display :99 >/dev/null 2>&1; then
  rm -f /tmp/.X99-lock /tmp/.X11-unix/X99
  (Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &)
  for i in $(seq 30); do xdpyinfo -display :99 >/dev/null 2>&1 && break; sleep 1; done
fi
