#!/usr/bin/env bash
# Starts Debian's MariaDB, creates the shop database and its user (as in Web.config's DB_CONN_OBNOREL_SHOP) and loads schema.sql.
set -e
cd "$(dirname "$0")"
service mariadb start
mysql <<'SQL'
CREATE DATABASE IF NOT EXISTS obnorel_shop;
CREATE USER IF NOT EXISTS 'xwcg'@'localhost' IDENTIFIED BY 'xwcg';
GRANT ALL ON obnorel_shop.* TO 'xwcg'@'localhost';
SQL
mysql obnorel_shop < schema.sql
