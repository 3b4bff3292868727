#!/usr/bin/env bash
# The database of the ODBC import tests: MariaDB on 127.0.0.1 with the database welleria_test and its user,
# reached through unixODBC and the MariaDB ODBC driver. Safe to run again.
set -u
export DEBIAN_FRONTEND=noninteractive
if ! dpkg -s mariadb-server unixodbc odbc-mariadb >/dev/null 2>&1; then
  apt-get update -qq && apt-get install -y -qq mariadb-server unixodbc odbc-mariadb >/dev/null || exit 1
fi
mariadb -e "select 1" >/dev/null 2>&1 || service mariadb start >/dev/null || exit 1
mariadb <<'SQL' || exit 1
CREATE DATABASE IF NOT EXISTS welleria_test;
CREATE USER IF NOT EXISTS 'welleria'@'127.0.0.1' IDENTIFIED BY 'welleria';
CREATE USER IF NOT EXISTS 'welleria'@'localhost' IDENTIFIED BY 'welleria';
GRANT ALL ON welleria_test.* TO 'welleria'@'127.0.0.1';
GRANT ALL ON welleria_test.* TO 'welleria'@'localhost';
SQL
