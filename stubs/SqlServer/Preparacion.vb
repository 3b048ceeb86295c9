' SQL Server stand-in: what a PostgreSQL database needs so that the translated T-SQL (Traductor.vb)
' runs with SQL Server's results. Schema tsql (Sesion puts it on the search_path); run by
' Sesion.Preparar, idempotently.
Friend Module Preparacion
    ''' <summary>
    ''' Where this stub parts from SQL Server: tsql.getdate reads the clock at each call, whereas
    ''' SQL Server evaluates GETDATE once per reference in a query, and it rounds to whole
    ''' milliseconds rather than to datetime's steps of about 3 ms. The weekday from tsql.datepart
    ''' is fixed at Sunday = 1, which SQL Server gives only under SET DATEFIRST 7. A float turned
    ''' into text by tsql.txt keeps all its digits, where SQL Server's style 0 keeps six significant
    ''' ones (1234567e0 gives '1.23457e+006').
    ''' </summary>
    Public Const Sql As String = "
CREATE SCHEMA IF NOT EXISTS tsql;

-- SQL Server's default collation: case-insensitive, accent-sensitive, blanks ignored (so trailing
-- blanks do not count; blanks inside a string do not either, unlike SQL Server). CREATE TABLE puts
-- string columns under it; LIKE is written as ILIKE under und-x-icu, since PostgreSQL 15 has no
-- LIKE under a nondeterministic collation.
CREATE COLLATION IF NOT EXISTS tsql.ci (provider = icu, locale = 'und-u-ks-level2-ka-shifted-kv-space', deterministic = false);

CREATE OR REPLACE FUNCTION tsql.getdate() RETURNS timestamp(3) LANGUAGE sql VOLATILE
AS $$ SELECT clock_timestamp()::timestamp(3) $$;

-- A value as text, as SQL Server converts it (estilo: CONVERT's style; 0 = 'Dec  5 2026  9:05AM').
CREATE OR REPLACE FUNCTION tsql.txt(v timestamp, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$
SELECT CASE estilo
  WHEN 1 THEN to_char(v, 'MM/DD/YY') WHEN 101 THEN to_char(v, 'MM/DD/YYYY')
  WHEN 3 THEN to_char(v, 'DD/MM/YY') WHEN 103 THEN to_char(v, 'DD/MM/YYYY')
  WHEN 4 THEN to_char(v, 'DD.MM.YY') WHEN 104 THEN to_char(v, 'DD.MM.YYYY')
  WHEN 5 THEN to_char(v, 'DD-MM-YY') WHEN 105 THEN to_char(v, 'DD-MM-YYYY')
  WHEN 8 THEN to_char(v, 'HH24:MI:SS') WHEN 108 THEN to_char(v, 'HH24:MI:SS')
  WHEN 11 THEN to_char(v, 'YY/MM/DD') WHEN 111 THEN to_char(v, 'YYYY/MM/DD')
  WHEN 12 THEN to_char(v, 'YYMMDD') WHEN 112 THEN to_char(v, 'YYYYMMDD')
  WHEN 20 THEN to_char(v, 'YYYY-MM-DD HH24:MI:SS') WHEN 120 THEN to_char(v, 'YYYY-MM-DD HH24:MI:SS')
  WHEN 21 THEN to_char(v, 'YYYY-MM-DD HH24:MI:SS.MS') WHEN 121 THEN to_char(v, 'YYYY-MM-DD HH24:MI:SS.MS')
  WHEN 126 THEN to_char(v, 'YYYY-MM-DD""T""HH24:MI:SS.MS')
  ELSE to_char(v, 'Mon ') || lpad(to_char(v, 'FMDD'), 2) || to_char(v, ' YYYY ') || lpad(to_char(v, 'FMHH12'), 2) || to_char(v, ':MIAM')
END $$;
CREATE OR REPLACE FUNCTION tsql.txt(v text, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v $$;
CREATE OR REPLACE FUNCTION tsql.txt(v numeric, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::text $$;
CREATE OR REPLACE FUNCTION tsql.txt(v bigint, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::text $$;
CREATE OR REPLACE FUNCTION tsql.txt(v integer, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::text $$;
CREATE OR REPLACE FUNCTION tsql.txt(v smallint, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::text $$;
CREATE OR REPLACE FUNCTION tsql.txt(v double precision, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::text $$;
CREATE OR REPLACE FUNCTION tsql.txt(v real, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::text $$;
CREATE OR REPLACE FUNCTION tsql.txt(v boolean, estilo integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT v::integer::text $$;

-- ISNULL(a, b): the type of a, b converted to it.
CREATE OR REPLACE FUNCTION tsql.isnull(a text, b text) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a text, b numeric) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b::text) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a numeric, b numeric) RETURNS numeric LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a bigint, b bigint) RETURNS bigint LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a integer, b integer) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a smallint, b smallint) RETURNS smallint LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a double precision, b double precision) RETURNS double precision LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a timestamp, b timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b) $$;
-- ISNULL(date, '') : an empty string is SQL Server's first date, 1900-01-01.
CREATE OR REPLACE FUNCTION tsql.isnull(a timestamp, b text) RETURNS timestamp LANGUAGE sql STABLE AS $$ SELECT coalesce(a, CASE WHEN trim(b) = '' THEN '1900-01-01'::timestamp ELSE b::timestamp END) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a boolean, b boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b) $$;
CREATE OR REPLACE FUNCTION tsql.isnull(a boolean, b integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS $$ SELECT coalesce(a, b <> 0) $$;

-- RTRIM / LTRIM / LEN of numbers and dates convert them to text first.
CREATE OR REPLACE FUNCTION tsql.rtrim(v numeric) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT pg_catalog.rtrim(tsql.txt(v)) $$;
CREATE OR REPLACE FUNCTION tsql.rtrim(v bigint) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.rtrim(v integer) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.rtrim(v double precision) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.rtrim(v timestamp) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.rtrim(v boolean) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.ltrim(v numeric) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT pg_catalog.ltrim(tsql.txt(v)) $$;
CREATE OR REPLACE FUNCTION tsql.ltrim(v bigint) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.ltrim(v integer) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.ltrim(v double precision) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.ltrim(v timestamp) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.ltrim(v boolean) RETURNS text LANGUAGE sql IMMUTABLE AS $$ SELECT tsql.txt(v) $$;
CREATE OR REPLACE FUNCTION tsql.len(v text) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT length(pg_catalog.rtrim(v)) $$;
CREATE OR REPLACE FUNCTION tsql.len(v numeric) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT length(tsql.txt(v)) $$;
CREATE OR REPLACE FUNCTION tsql.len(v bigint) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT length(tsql.txt(v)) $$;
CREATE OR REPLACE FUNCTION tsql.len(v integer) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT length(tsql.txt(v)) $$;
CREATE OR REPLACE FUNCTION tsql.len(v double precision) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT length(tsql.txt(v)) $$;
CREATE OR REPLACE FUNCTION tsql.len(v timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT length(tsql.txt(v)) $$;

CREATE OR REPLACE FUNCTION tsql.replicate(v text, n integer) RETURNS text LANGUAGE sql IMMUTABLE
AS $$ SELECT CASE WHEN n >= 0 THEN repeat(v, n) END $$;

-- STR(x [, length [, decimals]]): right-aligned, '*' when it does not fit.
CREATE OR REPLACE FUNCTION tsql.str(v numeric, largo integer DEFAULT 10, decimales integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE
AS $$ SELECT CASE WHEN length(r) > largo THEN repeat('*', largo) ELSE lpad(r, largo) END FROM (SELECT round(v, decimales)::text AS r) x $$;
CREATE OR REPLACE FUNCTION tsql.str(v double precision, largo integer DEFAULT 10, decimales integer DEFAULT 0) RETURNS text LANGUAGE sql IMMUTABLE
AS $$ SELECT tsql.str(v::numeric, largo, decimales) $$;

CREATE OR REPLACE FUNCTION tsql.year(v timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT extract(year FROM v)::integer $$;
CREATE OR REPLACE FUNCTION tsql.month(v timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT extract(month FROM v)::integer $$;
CREATE OR REPLACE FUNCTION tsql.day(v timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$ SELECT extract(day FROM v)::integer $$;

-- DATEDIFF / DATEADD / DATEPART; the translator passes the date part as a string.
CREATE OR REPLACE FUNCTION tsql.parte(p text) RETURNS text LANGUAGE sql IMMUTABLE AS $$
SELECT CASE lower(p) WHEN 'yy' THEN 'year' WHEN 'yyyy' THEN 'year' WHEN 'qq' THEN 'quarter' WHEN 'q' THEN 'quarter'
  WHEN 'mm' THEN 'month' WHEN 'm' THEN 'month' WHEN 'dd' THEN 'day' WHEN 'd' THEN 'day' WHEN 'dy' THEN 'dayofyear'
  WHEN 'y' THEN 'dayofyear' WHEN 'wk' THEN 'week' WHEN 'ww' THEN 'week' WHEN 'dw' THEN 'weekday' WHEN 'hh' THEN 'hour'
  WHEN 'mi' THEN 'minute' WHEN 'n' THEN 'minute' WHEN 'ss' THEN 'second' WHEN 's' THEN 'second' WHEN 'ms' THEN 'millisecond'
  ELSE lower(p) END $$;
-- Number of boundaries crossed, as SQL Server counts them.
CREATE OR REPLACE FUNCTION tsql.datediff(p text, a timestamp, b timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
SELECT (CASE tsql.parte(p)
  WHEN 'year' THEN extract(year FROM b) - extract(year FROM a)
  WHEN 'quarter' THEN (extract(year FROM b) - extract(year FROM a)) * 4 + extract(quarter FROM b) - extract(quarter FROM a)
  WHEN 'month' THEN (extract(year FROM b) - extract(year FROM a)) * 12 + extract(month FROM b) - extract(month FROM a)
  WHEN 'week' THEN ((b::date - extract(dow FROM b)::integer) - (a::date - extract(dow FROM a)::integer)) / 7
  WHEN 'hour' THEN extract(epoch FROM date_trunc('hour', b) - date_trunc('hour', a)) / 3600
  WHEN 'minute' THEN extract(epoch FROM date_trunc('minute', b) - date_trunc('minute', a)) / 60
  WHEN 'second' THEN extract(epoch FROM date_trunc('second', b) - date_trunc('second', a))
  WHEN 'millisecond' THEN extract(epoch FROM date_trunc('milliseconds', b) - date_trunc('milliseconds', a)) * 1000
  ELSE b::date - a::date END)::integer $$;
CREATE OR REPLACE FUNCTION tsql.dateadd(p text, n numeric, d timestamp) RETURNS timestamp LANGUAGE sql IMMUTABLE AS $$
SELECT d + trunc(n) * CASE tsql.parte(p)
  WHEN 'year' THEN interval '1 year' WHEN 'quarter' THEN interval '3 months' WHEN 'month' THEN interval '1 month'
  WHEN 'week' THEN interval '7 days' WHEN 'hour' THEN interval '1 hour' WHEN 'minute' THEN interval '1 minute'
  WHEN 'second' THEN interval '1 second' WHEN 'millisecond' THEN interval '1 millisecond' ELSE interval '1 day' END $$;
CREATE OR REPLACE FUNCTION tsql.datepart(p text, d timestamp) RETURNS integer LANGUAGE sql IMMUTABLE AS $$
SELECT CASE tsql.parte(p) WHEN 'weekday' THEN extract(dow FROM d)::integer + 1 WHEN 'dayofyear' THEN extract(doy FROM d)::integer
  WHEN 'millisecond' THEN extract(milliseconds FROM d)::integer % 1000 ELSE date_part(tsql.parte(p), d)::integer END $$;

-- ROUND of a float.
CREATE OR REPLACE FUNCTION tsql.round(v double precision, n integer) RETURNS double precision LANGUAGE sql IMMUTABLE
AS $$ SELECT round(v::numeric, n)::double precision $$;

-- BIT is boolean here; SQL Server compares it with 0/1.
CREATE OR REPLACE FUNCTION tsql.bit_eq(a boolean, b integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS $$ SELECT a::integer = b $$;
CREATE OR REPLACE FUNCTION tsql.bit_ne(a boolean, b integer) RETURNS boolean LANGUAGE sql IMMUTABLE AS $$ SELECT a::integer <> b $$;
CREATE OR REPLACE FUNCTION tsql.bit_eq(a integer, b boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS $$ SELECT a = b::integer $$;
CREATE OR REPLACE FUNCTION tsql.bit_ne(a integer, b boolean) RETURNS boolean LANGUAGE sql IMMUTABLE AS $$ SELECT a <> b::integer $$;

DO $$
BEGIN
  -- '+' joins strings.
  IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = '+' AND oprleft = 'text'::regtype AND oprright = 'text'::regtype) THEN
    CREATE OPERATOR tsql.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = pg_catalog.textcat);
  END IF;
  IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = '=' AND oprleft = 'boolean'::regtype AND oprright = 'integer'::regtype) THEN
    CREATE OPERATOR tsql.= (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = tsql.bit_eq);
    CREATE OPERATOR tsql.<> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = tsql.bit_ne);
    CREATE OPERATOR tsql.= (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = tsql.bit_eq);
    CREATE OPERATOR tsql.<> (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = tsql.bit_ne);
  END IF;
END $$;

-- A string as a date, as SQL Server reads it: a blank one is its first date, 1900-01-01 (PostgreSQL's
-- own input rejects it); any other through PostgreSQL's input, under the session's DateStyle.
CREATE OR REPLACE FUNCTION tsql.fecha(v text) RETURNS timestamp LANGUAGE sql STABLE STRICT AS $$
SELECT CASE WHEN length(btrim(v)) = 0 THEN '1900-01-01'::timestamp ELSE timestamp_in(v::cstring, 0, -1) END $$;
CREATE OR REPLACE FUNCTION tsql.fecha(v character) RETURNS timestamp LANGUAGE sql STABLE STRICT AS $$ SELECT tsql.fecha(v::text) $$;

-- A date compared with a string expression (FECHA BETWEEN @f1 AND ' ' + @f2): the string is
-- converted to a date, as SQL Server does.
DO $$
DECLARE p text[];
BEGIN
  FOREACH p SLICE 1 IN ARRAY ARRAY[['=', 'eq'], ['<>', 'ne'], ['<', 'lt'], ['<=', 'le'], ['>', 'gt'], ['>=', 'ge']] LOOP
    EXECUTE format('CREATE OR REPLACE FUNCTION tsql.fecha_%s(a timestamp, b text) RETURNS boolean LANGUAGE sql STABLE AS $f$ SELECT a %s tsql.fecha(b) $f$', p[2], p[1]);
    EXECUTE format('CREATE OR REPLACE FUNCTION tsql.fecha_%s(a text, b timestamp) RETURNS boolean LANGUAGE sql STABLE AS $f$ SELECT tsql.fecha(a) %s b $f$', p[2], p[1]);
    IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = p[1] AND oprleft = 'timestamp'::regtype AND oprright = 'text'::regtype) THEN
      EXECUTE format('CREATE OPERATOR tsql.%s (LEFTARG = timestamp, RIGHTARG = text, FUNCTION = tsql.fecha_%s)', p[1], p[2]);
      EXECUTE format('CREATE OPERATOR tsql.%s (LEFTARG = text, RIGHTARG = timestamp, FUNCTION = tsql.fecha_%s)', p[1], p[2]);
    END IF;
    -- Likewise a string column compared with a number (NUMCOMPRA BETWEEN 10 AND 20): the string is
    -- converted to the number.
    EXECUTE format('CREATE OR REPLACE FUNCTION tsql.numero_%s(a text, b numeric) RETURNS boolean LANGUAGE sql IMMUTABLE AS $f$ SELECT a::numeric %s b $f$', p[2], p[1]);
    EXECUTE format('CREATE OR REPLACE FUNCTION tsql.numero_%s(a numeric, b text) RETURNS boolean LANGUAGE sql IMMUTABLE AS $f$ SELECT a %s b::numeric $f$', p[2], p[1]);
    IF NOT EXISTS (SELECT 1 FROM pg_operator WHERE oprname = p[1] AND oprleft = 'text'::regtype AND oprright = 'numeric'::regtype) THEN
      EXECUTE format('CREATE OPERATOR tsql.%s (LEFTARG = text, RIGHTARG = numeric, FUNCTION = tsql.numero_%s)', p[1], p[2]);
      EXECUTE format('CREATE OPERATOR tsql.%s (LEFTARG = numeric, RIGHTARG = text, FUNCTION = tsql.numero_%s)', p[1], p[2]);
    END IF;
  END LOOP;
END $$;

-- Strings are stored into number, date and BIT columns, as SQL Server converts them on assignment;
-- into dates through tsql.fecha (CAST('' AS DATETIME), a blank string stored or compared below).
DO $$
DECLARE o text; d text;
BEGIN
  FOREACH o IN ARRAY ARRAY['text', 'character varying', 'character'] LOOP
    FOREACH d IN ARRAY ARRAY['numeric', 'integer', 'bigint', 'smallint', 'double precision', 'real', 'timestamp', 'boolean'] LOOP
      IF d = 'timestamp' AND EXISTS (SELECT 1 FROM pg_cast WHERE castsource = o::regtype AND casttarget = d::regtype AND castmethod <> 'f') THEN
        EXECUTE format('DROP CAST (%s AS %s)', o, d);     -- made WITH INOUT by an earlier version
      END IF;
      IF NOT EXISTS (SELECT 1 FROM pg_cast WHERE castsource = o::regtype AND casttarget = d::regtype) THEN
        IF d = 'timestamp' THEN
          EXECUTE format('CREATE CAST (%s AS %s) WITH FUNCTION tsql.fecha(%s) AS ASSIGNMENT', o, d, CASE o WHEN 'character' THEN 'character' ELSE 'text' END);
        ELSE
          EXECUTE format('CREATE CAST (%s AS %s) WITH INOUT AS ASSIGNMENT', o, d);
        END IF;
      END IF;
    END LOOP;
  END LOOP;
END $$;

-- 0/1 stored into BIT columns and back: PostgreSQL's own int <-> boolean casts, made assignment casts.
UPDATE pg_cast SET castcontext = 'a' WHERE castcontext = 'e'
  AND ((castsource = 'integer'::regtype AND casttarget = 'boolean'::regtype)
    OR (castsource = 'boolean'::regtype AND casttarget = 'integer'::regtype));
"
End Module
