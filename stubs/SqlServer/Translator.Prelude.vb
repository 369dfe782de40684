' Part of the stand-in for Microsoft SQL Server (stubs/SqlServer): what the translated SQL needs in
' each PostgreSQL database before the first batch (run once by the stand-in's start).

Partial Public Class Translator

    ''' <summary>
    ''' PostgreSQL statements, to run once in each database of the stand-in (as its owner, a
    ''' superuser) before any translated batch: case-insensitive text (citext), + on text, the
    ''' integer-to-bit conversion T-SQL does silently, the date functions with T-SQL's part names,
    ''' identity columns that follow explicitly inserted keys, and hierarchyid as ltree.
    ''' Running it again does no harm.
    ''' </summary>
    Public Shared ReadOnly Property Prelude As String
        Get
            Return PreludeSql
        End Get
    End Property

    ''' <summary>
    ''' Unlike SQL Server, several of these functions ignore session settings, ranges or types.
    ''' tsql_datepart counts weeks and weekdays from Sunday whatever SET DATEFIRST says.
    ''' tsql_isnumeric gives 0 for text such as '$' or '1,000', which ISNUMERIC accepts. tsql_isdate
    ''' accepts anything PostgreSQL casts to timestamp, including years before 1753 that ISDATE
    ''' rejects. tsql_dateadd adds days for any part name it does not list, where SQL Server refuses
    ''' an unknown part. tsql_object_id with a kind it does not list looks up a table, where
    ''' OBJECT_ID gives NULL for an object of another type.
    ''' </summary>
    Private Const PreludeSql As String = "
CREATE EXTENSION IF NOT EXISTS citext;
DO $p$ BEGIN
 EXECUTE format('ALTER DATABASE %I SET DateStyle = %L', current_database(), 'ISO, MDY');
END $p$;
SET DateStyle = 'ISO, MDY';

-- T-SQL compares and assigns 0 and 1 to bit columns.
UPDATE pg_cast SET castcontext = 'i'
 WHERE castsource = 'integer'::regtype AND casttarget = 'boolean'::regtype;

-- + joins text in T-SQL; NULL + text is NULL there too.
CREATE OR REPLACE FUNCTION tsql_concat(text, text) RETURNS text
 LANGUAGE sql IMMUTABLE STRICT AS 'SELECT $1 || $2';
DO $p$ BEGIN
 IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = '+'
                AND oprleft = 'text'::regtype AND oprright = 'text'::regtype) THEN
  CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = tsql_concat);
 END IF;
END $p$;

-- T-SQL compares text with a number as numbers: the text is converted ('' is 0, spaces around
-- are ignored, text that is no number fails), whether the column is text or the number is.
CREATE OR REPLACE FUNCTION tsql_num(text) RETURNS numeric LANGUAGE sql IMMUTABLE AS
 'SELECT CASE WHEN btrim($1) = '''' THEN 0 ELSE CAST(btrim($1) AS numeric) END';
DO $p$
DECLARE o text; f text; ops text[] := ARRAY['=', '<>', '<', '>', '<=', '>='];
 names text[] := ARRAY['eq', 'ne', 'lt', 'gt', 'le', 'ge']; i integer;
BEGIN
 FOR i IN 1 .. 6 LOOP
  o := ops[i];
  f := 'tsql_text_' || names[i] || '_num';
  EXECUTE format('CREATE OR REPLACE FUNCTION %I(text, numeric) RETURNS boolean LANGUAGE sql IMMUTABLE AS %L',
                 f, 'SELECT tsql_num($1) ' || o || ' $2');
  IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = o AND oprleft = 'text'::regtype AND oprright = 'numeric'::regtype) THEN
   EXECUTE format('CREATE OPERATOR %s (LEFTARG = text, RIGHTARG = numeric, FUNCTION = %I)', o, f);
  END IF;
  f := 'tsql_num_' || names[i] || '_text';
  EXECUTE format('CREATE OR REPLACE FUNCTION %I(numeric, text) RETURNS boolean LANGUAGE sql IMMUTABLE AS %L',
                 f, 'SELECT $1 ' || o || ' tsql_num($2)');
  IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = o AND oprleft = 'numeric'::regtype AND oprright = 'text'::regtype) THEN
   EXECUTE format('CREATE OPERATOR %s (LEFTARG = numeric, RIGHTARG = text, FUNCTION = %I)', o, f);
  END IF;
 END LOOP;
END $p$;

-- SUM keeps T-SQL's result types: int for int, smallint and tinyint, bigint for bigint (PostgreSQL
-- widens them), float for real; decimal and float as they are.
CREATE OR REPLACE FUNCTION tsql_sum_small(integer, smallint) RETURNS integer LANGUAGE sql IMMUTABLE AS
 'SELECT CASE WHEN $2 IS NULL THEN $1 ELSE COALESCE($1, 0) + $2 END';
CREATE OR REPLACE AGGREGATE tsql_sum(smallint) (SFUNC = tsql_sum_small, STYPE = integer);
CREATE OR REPLACE AGGREGATE tsql_sum(integer) (SFUNC = int4pl, STYPE = integer);
CREATE OR REPLACE AGGREGATE tsql_sum(bigint) (SFUNC = int8pl, STYPE = bigint);
CREATE OR REPLACE AGGREGATE tsql_sum(numeric) (SFUNC = numeric_add, STYPE = numeric);
CREATE OR REPLACE FUNCTION tsql_sum_real(double precision, real) RETURNS double precision LANGUAGE sql IMMUTABLE AS
 'SELECT CASE WHEN $2 IS NULL THEN $1 ELSE COALESCE($1, 0) + $2 END';
DO $p$ BEGIN
 IF EXISTS (SELECT 1 FROM pg_proc WHERE proname = 'tsql_sum' AND proargtypes[0] = 'real'::regtype AND prorettype = 'real'::regtype) THEN
  DROP AGGREGATE tsql_sum(real);
 END IF;
END $p$;
CREATE OR REPLACE AGGREGATE tsql_sum(real) (SFUNC = tsql_sum_real, STYPE = double precision);
CREATE OR REPLACE AGGREGATE tsql_sum(double precision) (SFUNC = float8pl, STYPE = double precision);

-- ISNULL(x, 'text') has the type of x: the text is converted to it ('' is 0 for a number, 1900-01-01
-- for a date and false for a bit, as T-SQL converts it).
CREATE OR REPLACE FUNCTION tsql_isnull(v anyelement, d text) RETURNS anyelement LANGUAGE plpgsql IMMUTABLE AS $f$
DECLARE r ALIAS FOR $0; t text;
BEGIN
 IF v IS NOT NULL OR d IS NULL THEN RETURN v; END IF;
 IF btrim(d) = '' THEN
  t := pg_typeof(v)::text;
  IF t IN ('smallint', 'integer', 'bigint', 'numeric', 'real', 'double precision') THEN r := 0; RETURN r; END IF;
  IF t = 'boolean' THEN r := false; RETURN r; END IF;
  IF t LIKE 'timestamp%' OR t = 'date' THEN r := '1900-01-01'; RETURN r; END IF;
 END IF;
 r := d;
 RETURN r;
END
$f$;

-- CONVERT(bit, x).
CREATE OR REPLACE FUNCTION tsql_bit(integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 <> 0';
CREATE OR REPLACE FUNCTION tsql_bit(numeric) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 <> 0';
CREATE OR REPLACE FUNCTION tsql_bit(boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1';
CREATE OR REPLACE FUNCTION tsql_bit(text) RETURNS boolean LANGUAGE sql IMMUTABLE AS
 'SELECT CASE WHEN $1 IS NULL THEN NULL WHEN lower($1) IN (''true'', ''false'') THEN lower($1) = ''true'' ELSE CAST($1 AS numeric) <> 0 END';

-- DATEPART with T-SQL's numbering: week 1 holds 1 January and weeks start on Sunday; weekday 1 is Sunday.
CREATE OR REPLACE FUNCTION tsql_datepart(part text, d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $f$
 SELECT CASE part
  WHEN 'year' THEN EXTRACT(YEAR FROM d)::integer
  WHEN 'quarter' THEN EXTRACT(QUARTER FROM d)::integer
  WHEN 'month' THEN EXTRACT(MONTH FROM d)::integer
  WHEN 'dayofyear' THEN EXTRACT(DOY FROM d)::integer
  WHEN 'day' THEN EXTRACT(DAY FROM d)::integer
  WHEN 'week' THEN ((EXTRACT(DOY FROM d)::integer - 1 + EXTRACT(DOW FROM date_trunc('year', d))::integer) / 7) + 1
  WHEN 'weekday' THEN EXTRACT(DOW FROM d)::integer + 1
  WHEN 'hour' THEN EXTRACT(HOUR FROM d)::integer
  WHEN 'minute' THEN EXTRACT(MINUTE FROM d)::integer
  WHEN 'second' THEN floor(EXTRACT(SECOND FROM d))::integer
  WHEN 'millisecond' THEN (floor(EXTRACT(MILLISECONDS FROM d))::integer % 1000)
 END
$f$;

-- DATEDIFF counts the boundaries of the part crossed between a and b.
CREATE OR REPLACE FUNCTION tsql_datediff(part text, a timestamp, b timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $f$
 SELECT CASE part
  WHEN 'year' THEN (EXTRACT(YEAR FROM b) - EXTRACT(YEAR FROM a))::integer
  WHEN 'quarter' THEN ((EXTRACT(YEAR FROM b) - EXTRACT(YEAR FROM a)) * 4 + EXTRACT(QUARTER FROM b) - EXTRACT(QUARTER FROM a))::integer
  WHEN 'month' THEN ((EXTRACT(YEAR FROM b) - EXTRACT(YEAR FROM a)) * 12 + EXTRACT(MONTH FROM b) - EXTRACT(MONTH FROM a))::integer
  WHEN 'day' THEN (b::date - a::date)
  WHEN 'dayofyear' THEN (b::date - a::date)
  WHEN 'weekday' THEN (b::date - a::date)
  WHEN 'week' THEN ((b::date - EXTRACT(DOW FROM b)::integer) - (a::date - EXTRACT(DOW FROM a)::integer)) / 7
  WHEN 'hour' THEN (EXTRACT(EPOCH FROM date_trunc('hour', b) - date_trunc('hour', a)) / 3600)::integer
  WHEN 'minute' THEN (EXTRACT(EPOCH FROM date_trunc('minute', b) - date_trunc('minute', a)) / 60)::integer
  WHEN 'second' THEN EXTRACT(EPOCH FROM date_trunc('second', b) - date_trunc('second', a))::integer
  WHEN 'millisecond' THEN (EXTRACT(EPOCH FROM b - a) * 1000)::integer
 END
$f$;

CREATE OR REPLACE FUNCTION tsql_dateadd(part text, n numeric, d timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $f$
 SELECT CASE part
  WHEN 'year' THEN d + trunc(n)::integer * interval '1 year'
  WHEN 'quarter' THEN d + trunc(n)::integer * interval '3 months'
  WHEN 'month' THEN d + trunc(n)::integer * interval '1 month'
  WHEN 'week' THEN d + trunc(n)::integer * interval '7 days'
  WHEN 'hour' THEN d + trunc(n)::integer * interval '1 hour'
  WHEN 'minute' THEN d + trunc(n)::integer * interval '1 minute'
  WHEN 'second' THEN d + trunc(n)::integer * interval '1 second'
  WHEN 'millisecond' THEN d + trunc(n)::integer * interval '1 millisecond'
  ELSE d + trunc(n)::integer * interval '1 day'
 END
$f$;

CREATE OR REPLACE FUNCTION tsql_charindex(find text, s text, start integer) RETURNS integer LANGUAGE sql IMMUTABLE AS $f$
 SELECT CASE WHEN strpos(substr(s, greatest(start, 1)), find) = 0 THEN 0
        ELSE strpos(substr(s, greatest(start, 1)), find) + greatest(start, 1) - 1 END
$f$;

CREATE OR REPLACE FUNCTION tsql_isnumeric(s text) RETURNS integer LANGUAGE sql IMMUTABLE AS $f$
 SELECT CASE WHEN s ~ '^\s*[-+]?(\d+\.?\d*|\.\d+)([eE][-+]?\d+)?\s*$' THEN 1 ELSE 0 END
$f$;

CREATE OR REPLACE FUNCTION tsql_isdate(s text) RETURNS integer LANGUAGE plpgsql IMMUTABLE AS $f$
BEGIN
 PERFORM CAST(s AS timestamp);
 RETURN CASE WHEN s IS NULL THEN 0 ELSE 1 END;
EXCEPTION WHEN others THEN RETURN 0;
END
$f$;

-- SCOPE_IDENTITY(): the last identity value the batch's own statements inserted (not those of the
-- triggers they fired), NULL before the first; @@IDENTITY: the last one of the session, triggers'
-- too. tsql_identity_sync records them; the session clears the first at each batch that reads it.
CREATE OR REPLACE FUNCTION tsql_scope_identity() RETURNS bigint LANGUAGE sql VOLATILE AS $f$
 SELECT CAST(NULLIF(current_setting('tsql.scope_identity', true), '') AS bigint)
$f$;
CREATE OR REPLACE FUNCTION tsql_identity() RETURNS bigint LANGUAGE sql VOLATILE AS $f$
 SELECT CAST(NULLIF(current_setting('tsql.identity', true), '') AS bigint)
$f$;

-- OBJECT_ID('name'), with [brackets], dbo., tempdb.. or Db.dbo. as T-SQL writes them.
DROP FUNCTION IF EXISTS tsql_object_id(text);
CREATE FUNCTION tsql_object_id(n text) RETURNS bigint LANGUAGE plpgsql STABLE AS $f$
DECLARE parts text[]; base text; db text;
BEGIN
 IF n IS NULL THEN RETURN NULL; END IF;
 parts := string_to_array(replace(replace(n, '[', ''), ']', ''), '.');
 base := lower(parts[array_length(parts, 1)]);
 db := CASE WHEN array_length(parts, 1) >= 3 THEN lower(parts[1]) END;
 IF db IS NULL OR db = '' OR db = 'tempdb' THEN RETURN to_regclass(quote_ident(base))::oid::bigint; END IF;
 RETURN to_regclass(quote_ident(db) || '.' || quote_ident(base))::oid::bigint;
END
$f$;

-- OBJECT_ID('name', 'type'): a trigger ('TR') or function ('FN', 'IF', 'TF') by its name; a table otherwise.
CREATE OR REPLACE FUNCTION tsql_object_id(n text, kind text) RETURNS bigint LANGUAGE plpgsql STABLE AS $f$
DECLARE parts text[]; base text;
BEGIN
 IF n IS NULL THEN RETURN NULL; END IF;
 parts := string_to_array(replace(replace(n, '[', ''), ']', ''), '.');
 base := lower(parts[array_length(parts, 1)]);
 IF upper(btrim(kind)) = 'TR' THEN
  RETURN (SELECT min(p.oid)::bigint FROM pg_proc p JOIN pg_trigger t ON t.tgfoid = p.oid WHERE p.proname = base);
 ELSIF upper(btrim(kind)) IN ('FN', 'IF', 'TF', 'P') THEN
  RETURN (SELECT min(p.oid)::bigint FROM pg_proc p WHERE p.proname = base);
 END IF;
 RETURN tsql_object_id(n);
END
$f$;

-- An identity column accepts an explicitly inserted key and then goes on above it, as SQL Server
-- reseeds after IDENTITY_INSERT. The row's key becomes @@IDENTITY, and SCOPE_IDENTITY() when the
-- insert is a statement of the batch itself (trigger depth 1: this trigger only), not of a trigger.
CREATE OR REPLACE FUNCTION tsql_identity_sync() RETURNS trigger LANGUAGE plpgsql AS $f$
DECLARE v bigint; s text; lv bigint; called boolean;
BEGIN
 EXECUTE format('SELECT ($1).%I', TG_ARGV[0]) USING NEW INTO v;
 s := pg_get_serial_sequence(format('%I.%I', TG_TABLE_SCHEMA, TG_TABLE_NAME), TG_ARGV[0]);
 IF v IS NOT NULL AND s IS NOT NULL THEN
  EXECUTE format('SELECT last_value, is_called FROM %s', s) INTO lv, called;
  IF v > lv OR (NOT called AND v >= lv) THEN PERFORM setval(s, v); END IF;
 END IF;
 IF v IS NOT NULL THEN
  PERFORM set_config('tsql.identity', v::text, false);
  IF pg_trigger_depth() = 1 THEN PERFORM set_config('tsql.scope_identity', v::text, false); END IF;
 END IF;
 RETURN NEW;
END
$f$;

-- hierarchyid as ltree: '/1/3/' is the path 1.3, the root '/' the empty path.
CREATE EXTENSION IF NOT EXISTS ltree;
CREATE OR REPLACE FUNCTION hid_parse(p text) RETURNS ltree LANGUAGE sql IMMUTABLE STRICT AS
 'SELECT text2ltree(replace(trim(both ''/'' from $1), ''/'', ''.''))';
CREATE OR REPLACE FUNCTION hid_getlevel(n ltree) RETURNS smallint LANGUAGE sql IMMUTABLE AS
 'SELECT nlevel($1)::smallint';
CREATE OR REPLACE FUNCTION hid_getancestor(n ltree, k integer) RETURNS ltree LANGUAGE sql IMMUTABLE AS $f$
 SELECT CASE WHEN k > nlevel(n) THEN NULL WHEN k = nlevel(n) THEN ''::ltree ELSE subpath(n, 0, nlevel(n) - k) END
$f$;
CREATE OR REPLACE FUNCTION hid_isdescendantof(n ltree, p ltree) RETURNS boolean LANGUAGE sql IMMUTABLE AS
 'SELECT $1 <@ $2';
CREATE OR REPLACE FUNCTION hid_tostring(n ltree) RETURNS text LANGUAGE sql IMMUTABLE AS $f$
 SELECT CASE WHEN n IS NULL THEN NULL WHEN nlevel(n) = 0 THEN '/' ELSE '/' || replace(ltree2text(n), '.', '/') || '/' END
$f$;
"

End Class
