#!/usr/bin/env bash
# Starts MariaDB on this machine (socket and loopback only) when it isn't running, creates the database
# `app`, its user and the App's tables (002_App/src/Database/schema.sql), and puts the server in
# sql_mode MSSQL so that it takes the code's T-SQL. Run as root.
set -e
here=$(cd "$(dirname "$0")" && pwd)
if ! mysqladmin -uroot status >/dev/null 2>&1; then
    mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
    (mysqld_safe --bind-address=127.0.0.1 >/tmp/mysqld.log 2>&1 &)
    for i in $(seq 60); do mysqladmin -uroot status >/dev/null 2>&1 && break; sleep 1; done
fi
mysql -uroot <<SQL
CREATE DATABASE IF NOT EXISTS app CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'app'@'localhost' IDENTIFIED BY 'app';
GRANT ALL ON app.* TO 'app'@'localhost';
SET GLOBAL sql_mode = 'MSSQL';
SQL
mysql -uroot app < "$here/002_App/src/Database/schema.sql"
