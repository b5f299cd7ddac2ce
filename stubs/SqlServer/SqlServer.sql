-- Stands in for SQL Server's built-in functions, operators and system tables (sysobjects, syscolumns,
-- sysdatabases, sysprocesses) for the SQL Server stand-in. Run by it in every database at start; new
-- databases inherit it from template1. Schema tds is on every session's search path.
CREATE SCHEMA IF NOT EXISTS tds;
-- Names in the system views compare without regard to case, as on SQL Server.
CREATE EXTENSION IF NOT EXISTS citext WITH SCHEMA tds;
DROP VIEW IF EXISTS tds.sysobjects, tds.syscolumns, tds.sysdatabases, tds.sysprocesses CASCADE;
-- The names as the schema spells them (PostgreSQL keeps unquoted names in lower case).
CREATE TABLE IF NOT EXISTS tds.names (lname text PRIMARY KEY, name text NOT NULL);
-- bit columns are boolean: integers 0/1 pass into them as SQL Server's do.
UPDATE pg_cast SET castcontext = 'i' WHERE castsource = 'int4'::regtype AND casttarget = 'bool'::regtype;
CREATE OR REPLACE FUNCTION tds.getdate() RETURNS timestamp(3) LANGUAGE sql AS 'SELECT localtimestamp(2)::timestamp(3)';
CREATE OR REPLACE FUNCTION tds.len(text) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim($1))';
CREATE OR REPLACE FUNCTION tds.charindex(text, text, int DEFAULT 1) RETURNS int LANGUAGE sql IMMUTABLE AS
 'SELECT CASE WHEN strpos(substr($2, greatest($3, 1)), $1) = 0 THEN 0 ELSE strpos(substr($2, greatest($3, 1)), $1) + greatest($3, 1) - 1 END';
CREATE OR REPLACE FUNCTION tds.str(float8, int DEFAULT 10, int DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS
 'SELECT lpad(round($1::numeric, $3)::text, $2)';
CREATE OR REPLACE FUNCTION tds.replicate(text, int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT repeat($1, $2)';
CREATE OR REPLACE FUNCTION tds.space(int) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT repeat('' '', $1)';
CREATE OR REPLACE FUNCTION tds.round(float8, int) RETURNS numeric LANGUAGE sql IMMUTABLE AS 'SELECT round($1::numeric, $2)';
CREATE OR REPLACE FUNCTION tds.newid() RETURNS uuid LANGUAGE sql AS 'SELECT gen_random_uuid()';
CREATE OR REPLACE FUNCTION tds.isnumeric(text) RETURNS int LANGUAGE sql IMMUTABLE AS
 'SELECT CASE WHEN $1 ~ ''^\s*[-+]?(\d+\.?\d*|\.\d+)\s*$'' THEN 1 ELSE 0 END';
CREATE OR REPLACE FUNCTION tds.serverproperty(text) RETURNS text LANGUAGE sql AS 'SELECT ''11.0.2100.60''::text';
CREATE OR REPLACE FUNCTION tds.dpart(text) RETURNS text LANGUAGE sql IMMUTABLE AS $$
 SELECT CASE lower($1) WHEN 'yy' THEN 'year' WHEN 'yyyy' THEN 'year' WHEN 'qq' THEN 'quarter' WHEN 'q' THEN 'quarter'
  WHEN 'mm' THEN 'month' WHEN 'm' THEN 'month' WHEN 'dd' THEN 'day' WHEN 'd' THEN 'day' WHEN 'dy' THEN 'doy' WHEN 'y' THEN 'doy'
  WHEN 'dayofyear' THEN 'doy' WHEN 'wk' THEN 'week' WHEN 'ww' THEN 'week' WHEN 'dw' THEN 'dow' WHEN 'weekday' THEN 'dow'
  WHEN 'hh' THEN 'hour' WHEN 'mi' THEN 'minute' WHEN 'n' THEN 'minute' WHEN 'ss' THEN 'second' WHEN 's' THEN 'second'
  WHEN 'ms' THEN 'millisecond' ELSE lower($1) END $$;
CREATE OR REPLACE FUNCTION tds.datepart(text, timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS $$
 SELECT CASE tds.dpart($1) WHEN 'dow' THEN extract(dow FROM $2)::int + 1 WHEN 'millisecond' THEN extract(milliseconds FROM $2)::int % 1000
  WHEN 'week' THEN ((extract(doy FROM $2)::int + extract(dow FROM date_trunc('year', $2))::int - 1) / 7) + 1
  ELSE floor(date_part(tds.dpart($1), $2))::int END $$;
CREATE OR REPLACE FUNCTION tds.year(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(year FROM $1)::int';
CREATE OR REPLACE FUNCTION tds.month(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(month FROM $1)::int';
CREATE OR REPLACE FUNCTION tds.day(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(day FROM $1)::int';
-- SQL Server converts a date held as text, and a number, where these take a date or text.
CREATE OR REPLACE FUNCTION tds.year(text) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(year FROM $1::timestamp)::int';
CREATE OR REPLACE FUNCTION tds.month(text) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(month FROM $1::timestamp)::int';
CREATE OR REPLACE FUNCTION tds.day(text) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(day FROM $1::timestamp)::int';
CREATE OR REPLACE FUNCTION tds.len(numeric) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim($1::text))';
CREATE OR REPLACE FUNCTION tds.isnull(numeric, numeric) RETURNS numeric LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';
CREATE OR REPLACE FUNCTION tds.isnull(text, text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';
CREATE OR REPLACE FUNCTION tds.isnull(timestamp, timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';
CREATE OR REPLACE FUNCTION tds.dateadd(text, float8, timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
 SELECT CASE tds.dpart($1) WHEN 'year' THEN $3 + make_interval(years => $2::int) WHEN 'quarter' THEN $3 + make_interval(months => 3 * $2::int)
  WHEN 'month' THEN $3 + make_interval(months => $2::int) WHEN 'week' THEN $3 + make_interval(days => 7 * $2::int)
  WHEN 'hour' THEN $3 + make_interval(hours => $2::int) WHEN 'minute' THEN $3 + make_interval(mins => $2::int)
  WHEN 'second' THEN $3 + make_interval(secs => $2) WHEN 'millisecond' THEN $3 + make_interval(secs => $2 / 1000)
  ELSE $3 + make_interval(days => $2::int) END $$;
CREATE OR REPLACE FUNCTION tds.datediff(text, timestamp, timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS $$
 SELECT CASE tds.dpart($1) WHEN 'year' THEN extract(year FROM $3)::int - extract(year FROM $2)::int
  WHEN 'quarter' THEN (extract(year FROM $3)::int * 4 + extract(quarter FROM $3)::int) - (extract(year FROM $2)::int * 4 + extract(quarter FROM $2)::int)
  WHEN 'month' THEN (extract(year FROM $3)::int * 12 + extract(month FROM $3)::int) - (extract(year FROM $2)::int * 12 + extract(month FROM $2)::int)
  WHEN 'week' THEN (($3::date - extract(dow FROM $3)::int) - ($2::date - extract(dow FROM $2)::int)) / 7
  WHEN 'hour' THEN ((extract(epoch FROM date_trunc('hour', $3)) - extract(epoch FROM date_trunc('hour', $2))) / 3600)::int
  WHEN 'minute' THEN ((extract(epoch FROM date_trunc('minute', $3)) - extract(epoch FROM date_trunc('minute', $2))) / 60)::int
  WHEN 'second' THEN (extract(epoch FROM date_trunc('second', $3)) - extract(epoch FROM date_trunc('second', $2)))::int
  ELSE $3::date - $2::date END $$;
-- @@IDENTITY: the last identity value this session made (null before any).
CREATE OR REPLACE FUNCTION tds.identity() RETURNS numeric LANGUAGE plpgsql AS
 'BEGIN RETURN lastval(); EXCEPTION WHEN OTHERS THEN RETURN NULL; END';
DO $$ BEGIN
 IF NOT EXISTS (SELECT 1 FROM pg_operator o JOIN pg_namespace s ON s.oid = o.oprnamespace WHERE s.nspname = 'tds' AND o.oprname = '+') THEN
  CREATE OPERATOR tds.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
 END IF; END $$;
CREATE OR REPLACE FUNCTION tds.db_id(text) RETURNS int LANGUAGE sql AS 'SELECT oid::int FROM pg_database WHERE datname = lower($1)';
CREATE OR REPLACE FUNCTION tds.db_name() RETURNS text LANGUAGE sql AS 'SELECT current_database()::text';
CREATE OR REPLACE FUNCTION tds.object_id(text) RETURNS int LANGUAGE sql AS $$
 SELECT CASE WHEN position('#' IN $1) > 0 THEN to_regclass('pg_temp.' || lower(substr($1, position('#' IN $1) + 1)))::oid::int
  ELSE coalesce(to_regclass(lower(regexp_replace(translate($1, '[]', ''), '^.*\.', '')))::oid::int,
   (SELECT min(p.oid)::int FROM pg_proc p JOIN pg_namespace s ON s.oid = p.pronamespace
    WHERE s.nspname = 'public' AND p.proname = lower(regexp_replace(translate($1, '[]', ''), '^.*\.', '')))) END $$;
CREATE OR REPLACE VIEW tds.sysobjects AS
 SELECT coalesce(n.name, c.relname)::tds.citext AS name, c.oid::int AS id,
  (CASE c.relkind WHEN 'v' THEN 'V' ELSE 'U' END)::varchar(2) AS xtype, (CASE c.relkind WHEN 'v' THEN 'V' ELSE 'U' END)::varchar(2) AS type
 FROM pg_class c JOIN pg_namespace s ON s.oid = c.relnamespace LEFT JOIN tds.names n ON n.lname = c.relname
 WHERE s.nspname = 'public' AND c.relkind IN ('r', 'v')
 UNION ALL
 SELECT coalesce(n.name, p.proname)::tds.citext, p.oid::int, 'P', 'P'
 FROM pg_proc p JOIN pg_namespace s ON s.oid = p.pronamespace LEFT JOIN tds.names n ON n.lname = p.proname
 WHERE s.nspname = 'public';
CREATE OR REPLACE FUNCTION tds.objectproperty(int, text) RETURNS int LANGUAGE sql AS $$
 SELECT CASE lower($2) WHEN 'isusertable' THEN (xtype = 'U')::int WHEN 'isview' THEN (xtype = 'V')::int
  WHEN 'isprocedure' THEN (xtype = 'P')::int ELSE 0 END FROM tds.sysobjects WHERE id = $1 $$;
CREATE OR REPLACE VIEW tds.syscolumns AS
 SELECT coalesce(n.name, a.attname)::tds.citext AS name, a.attrelid::int AS id, a.attnum::smallint AS colid,
  (NOT a.attnotnull)::int AS isnullable
 FROM pg_attribute a JOIN pg_class c ON c.oid = a.attrelid JOIN pg_namespace s ON s.oid = c.relnamespace
  LEFT JOIN tds.names n ON n.lname = a.attname
 WHERE a.attnum > 0 AND NOT a.attisdropped AND (s.nspname = 'public' OR s.oid = pg_my_temp_schema());
CREATE OR REPLACE VIEW tds.sysdatabases AS
 SELECT datname::tds.citext AS name, oid::int AS dbid FROM pg_database WHERE NOT datistemplate;
CREATE OR REPLACE VIEW tds.sysprocesses AS
 SELECT pid AS spid, d.oid::int AS dbid FROM pg_stat_activity a JOIN pg_database d ON d.datname = a.datname
 WHERE a.pid <> pg_backend_pid();
