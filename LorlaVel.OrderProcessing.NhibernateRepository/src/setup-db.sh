#!/usr/bin/env bash
# Starts MariaDB, creates the database lorlavel and its local user, and loads schema.sql (dropping old tables).
set -euo pipefail
service mariadb start
mysql -uroot <<SQL
CREATE DATABASE IF NOT EXISTS lorlavel;
CREATE USER IF NOT EXISTS 'lorlavel'@'localhost' IDENTIFIED BY 'lorlavel';
CREATE USER IF NOT EXISTS 'lorlavel'@'127.0.0.1' IDENTIFIED BY 'lorlavel';
GRANT ALL ON lorlavel.* TO 'lorlavel'@'localhost';
GRANT ALL ON lorlavel.* TO 'lorlavel'@'127.0.0.1';
SQL
mysql -uroot lorlavel < "$(dirname "$0")/schema.sql"
