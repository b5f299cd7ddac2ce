#!/usr/bin/env bash
# Starts Debian's PostgreSQL (the store behind the SQL Server stand-in) and makes the login role the
# program's SAdminCon.xml names, sa with password sa, once. Run as root.
set -euo pipefail
cd /
service postgresql start >/dev/null
su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname = 'sa'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"CREATE ROLE sa LOGIN SUPERUSER PASSWORD 'sa'\""
