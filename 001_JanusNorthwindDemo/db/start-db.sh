#!/bin/sh
# Starts a local MariaDB if none is running, then (re)creates the northwind database and user
# and loads northwind.sql, so every run starts from the same data. Run as root.
set -e
cd "$(dirname "$0")"
if ! mysqladmin ping >/dev/null 2>&1; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  [ -d /var/lib/mysql/mysql ] || mysql_install_db --user=mysql >/dev/null
  nohup mysqld_safe >/dev/null 2>&1 &
  i=0
  until mysqladmin ping >/dev/null 2>&1; do
    i=$((i + 1)); [ $i -le 60 ] || { echo "MariaDB did not start" >&2; exit 1; }
    sleep 1
  done
fi
mysql -uroot <<'SQL'
DROP DATABASE IF EXISTS northwind;
CREATE DATABASE northwind CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE USER IF NOT EXISTS 'northwind'@'localhost' IDENTIFIED BY 'northwind';
GRANT ALL PRIVILEGES ON northwind.* TO 'northwind'@'localhost';
SQL
mysql -uroot northwind < northwind.sql
echo "northwind database ready"
