-- Stands in for SQL Server's built-in functions and catalog views: the PostgreSQL objects that the
-- T-SQL translation (TSql.vb) names. Run once into every new catalog, before the catalog's schema.
-- Plain PostgreSQL; statements end with ';'.

CREATE EXTENSION IF NOT EXISTS citext;
CREATE SCHEMA IF NOT EXISTS tsql;

-- ISNULL(x, y): the first argument decides the type, as on SQL Server.
CREATE FUNCTION tsql.isnull(integer, integer) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE FUNCTION tsql.isnull(bigint, bigint) RETURNS bigint LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE FUNCTION tsql.isnull(numeric, numeric) RETURNS numeric LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE FUNCTION tsql.isnull(double precision, double precision) RETURNS double precision LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE FUNCTION tsql.isnull(text, text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE FUNCTION tsql.isnull(text, integer) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2::text)';
CREATE FUNCTION tsql.isnull(timestamp, timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';

-- LEN ignores trailing blanks; YEAR, MONTH, DAY give int.
CREATE FUNCTION tsql.len(text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim($1))';
CREATE FUNCTION tsql.year(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(year FROM $1)::int';
CREATE FUNCTION tsql.month(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(month FROM $1)::int';
CREATE FUNCTION tsql.day(timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT extract(day FROM $1)::int';

-- '+' between strings joins them; between a string and an int the string is read as a number.
CREATE FUNCTION tsql.concat_plus(text, text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT $1 || $2';
CREATE FUNCTION tsql.text_plus_int(text, integer) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT trim($1)::int + $2';
CREATE FUNCTION tsql.int_plus_text(integer, text) RETURNS integer LANGUAGE sql IMMUTABLE AS 'SELECT $1 + trim($2)::int';
CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = tsql.concat_plus);
CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = integer, FUNCTION = tsql.text_plus_int);
CREATE OPERATOR public.+ (LEFTARG = integer, RIGHTARG = text, FUNCTION = tsql.int_plus_text);

-- INFORMATION_SCHEMA as SQL Server shows it: the dbo (public) objects, names compared case-insensitively.
CREATE VIEW tsql.columns AS
  SELECT table_catalog::citext AS table_catalog, 'dbo'::citext AS table_schema, table_name::citext AS table_name,
         column_name::citext AS column_name, ordinal_position::int AS ordinal_position,
         column_default::text AS column_default, is_nullable::varchar(3) AS is_nullable,
         data_type::citext AS data_type, character_maximum_length::int AS character_maximum_length,
         numeric_precision::int AS numeric_precision, numeric_scale::int AS numeric_scale
  FROM information_schema.columns WHERE table_schema = 'public';
CREATE VIEW tsql.tables AS
  SELECT table_catalog::citext AS table_catalog, 'dbo'::citext AS table_schema, table_name::citext AS table_name,
         table_type::varchar(10) AS table_type
  FROM information_schema.tables WHERE table_schema = 'public';
CREATE VIEW tsql.table_constraints AS
  SELECT constraint_catalog::citext AS constraint_catalog, 'dbo'::citext AS constraint_schema,
         constraint_name::citext AS constraint_name, table_catalog::citext AS table_catalog,
         'dbo'::citext AS table_schema, table_name::citext AS table_name, constraint_type::varchar(11) AS constraint_type
  FROM information_schema.table_constraints WHERE table_schema = 'public' AND constraint_type <> 'NOT NULL'
    AND constraint_name NOT LIKE '%_not_null';

-- dbo.sysobjects, object_id() and OBJECTPROPERTY() for the tables and views of dbo (public).
CREATE VIEW tsql.sysobjects AS
  SELECT c.oid::int AS id, c.relname::citext AS name,
         (CASE c.relkind WHEN 'v' THEN 'V' ELSE 'U' END)::char(2) AS xtype, 0 AS uid
  FROM pg_class c WHERE c.relnamespace = 'public'::regnamespace AND c.relkind IN ('r', 'p', 'v');
CREATE FUNCTION tsql.object_id(text) RETURNS integer LANGUAGE sql STABLE AS $$
  SELECT id FROM tsql.sysobjects
  WHERE name = regexp_replace(replace(replace($1, '[', ''), ']', ''), '^.*\.', '')::citext $$;
CREATE FUNCTION tsql.objectproperty(integer, text) RETURNS integer LANGUAGE sql STABLE AS $$
  SELECT CASE lower($2) WHEN 'isusertable' THEN (xtype = 'U')::int WHEN 'isview' THEN (xtype = 'V')::int END
  FROM tsql.sysobjects WHERE id = $1 $$;

-- db_id() and sys.master_files: a data file (type 0) and a log file (type 1) for the current catalog.
CREATE FUNCTION tsql.db_id() RETURNS integer LANGUAGE sql STABLE AS
  'SELECT oid::int FROM pg_database WHERE datname = current_database()';
CREATE VIEW tsql.master_files AS
  SELECT tsql.db_id() AS database_id, f.file_id, (current_database() || f.suffix)::varchar(128) AS name,
         f.type, (CASE f.type WHEN 0 THEN 'ROWS' ELSE 'LOG' END)::varchar(60) AS type_desc
  FROM (VALUES (1, '', 0::smallint), (2, '_log', 1::smallint)) AS f(file_id, suffix, type);
