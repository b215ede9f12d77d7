#!/bin/sh
# Starts PostgreSQL, creates the role and the database that SK5011.ini points at, and loads SK5011.sql.
set -e
service postgresql start
su postgres -c "psql -qc \"DROP DATABASE IF EXISTS sk5011\" -c \"DROP ROLE IF EXISTS sk5011\" \
 -c \"CREATE ROLE sk5011 LOGIN PASSWORD 'sk5011'\" -c \"CREATE DATABASE sk5011 OWNER sk5011 ENCODING 'UTF8' TEMPLATE template0\""
PGPASSWORD=sk5011 psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U sk5011 -d sk5011 -f "$(dirname "$0")/SK5011.sql"
