-- Part of the stand-in for the SQL Server the application's code expects (it speaks TDS and
-- hands every statement to PostgreSQL): the PostgreSQL objects that give the T-SQL the code
-- sends its T-SQL meaning. Load this before db/schema.sql and db/data.sql, as a superuser
-- (it changes pg_cast and creates casts between built-in types).

-- getdate(): the current local date and time, like T-SQL's datetime.
CREATE OR REPLACE FUNCTION public.getdate() RETURNS timestamp
    LANGUAGE sql STABLE AS $$ SELECT localtimestamp(3) $$;

-- a + ' ' + b on strings: concatenation (NULL on either side gives NULL, as in T-SQL).
CREATE OR REPLACE FUNCTION public.tsql_concat(text, text) RETURNS text
    LANGUAGE sql IMMUTABLE AS $$ SELECT $1 || $2 $$;
CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = public.tsql_concat);

-- bit compared with an integer (bit_status = 1, 1 = bit_activo, Activo <> 0): the bit counts
-- as 1 or 0.
CREATE OR REPLACE FUNCTION public.tsql_bit_value(boolean) RETURNS integer
    LANGUAGE sql IMMUTABLE AS $$ SELECT CASE WHEN $1 THEN 1 WHEN NOT $1 THEN 0 END $$;
CREATE OR REPLACE FUNCTION public.tsql_eq(boolean, integer) RETURNS boolean
    LANGUAGE sql IMMUTABLE AS $$ SELECT public.tsql_bit_value($1) = $2 $$;
CREATE OR REPLACE FUNCTION public.tsql_ne(boolean, integer) RETURNS boolean
    LANGUAGE sql IMMUTABLE AS $$ SELECT public.tsql_bit_value($1) <> $2 $$;
CREATE OR REPLACE FUNCTION public.tsql_eq(integer, boolean) RETURNS boolean
    LANGUAGE sql IMMUTABLE AS $$ SELECT $1 = public.tsql_bit_value($2) $$;
CREATE OR REPLACE FUNCTION public.tsql_ne(integer, boolean) RETURNS boolean
    LANGUAGE sql IMMUTABLE AS $$ SELECT $1 <> public.tsql_bit_value($2) $$;
CREATE OPERATOR public.= (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = public.tsql_eq,
    COMMUTATOR = OPERATOR(public.=), NEGATOR = OPERATOR(public.<>));
CREATE OPERATOR public.<> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = public.tsql_ne,
    COMMUTATOR = OPERATOR(public.<>), NEGATOR = OPERATOR(public.=));
CREATE OPERATOR public.= (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = public.tsql_eq,
    COMMUTATOR = OPERATOR(public.=), NEGATOR = OPERATOR(public.<>));
CREATE OPERATOR public.<> (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = public.tsql_ne,
    COMMUTATOR = OPERATOR(public.<>), NEGATOR = OPERATOR(public.=));

-- varchar compared with an integer (CR.str_aerolinea = CA.id_la, CP.str_registro =
-- MU.int_cedula): text holding an integer compares by number; any other text never matches
-- (and never raises an error).
CREATE OR REPLACE FUNCTION public.tsql_int_value(text) RETURNS numeric
    LANGUAGE sql IMMUTABLE AS $$
    SELECT CASE WHEN $1 ~ '^\s*[-+]?[0-9]+\s*$' THEN btrim($1)::varchar::numeric END $$;
CREATE OR REPLACE FUNCTION public.tsql_eq(text, integer) RETURNS boolean
    LANGUAGE sql IMMUTABLE AS $$
    SELECT CASE WHEN $1 IS NULL OR $2 IS NULL THEN NULL
                ELSE coalesce(public.tsql_int_value($1) = $2, false) END $$;
CREATE OR REPLACE FUNCTION public.tsql_ne(text, integer) RETURNS boolean
    LANGUAGE sql IMMUTABLE AS $$ SELECT NOT public.tsql_eq($1, $2) $$;
CREATE OR REPLACE FUNCTION public.tsql_eq(integer, text) RETURNS boolean
    LANGUAGE sql IMMUTABLE AS $$ SELECT public.tsql_eq($2, $1) $$;
CREATE OR REPLACE FUNCTION public.tsql_ne(integer, text) RETURNS boolean
    LANGUAGE sql IMMUTABLE AS $$ SELECT NOT public.tsql_eq($2, $1) $$;
CREATE OPERATOR public.= (LEFTARG = text, RIGHTARG = integer, FUNCTION = public.tsql_eq,
    COMMUTATOR = OPERATOR(public.=), NEGATOR = OPERATOR(public.<>));
CREATE OPERATOR public.<> (LEFTARG = text, RIGHTARG = integer, FUNCTION = public.tsql_ne,
    COMMUTATOR = OPERATOR(public.<>), NEGATOR = OPERATOR(public.=));
CREATE OPERATOR public.= (LEFTARG = integer, RIGHTARG = text, FUNCTION = public.tsql_eq,
    COMMUTATOR = OPERATOR(public.=), NEGATOR = OPERATOR(public.<>));
CREATE OPERATOR public.<> (LEFTARG = integer, RIGHTARG = text, FUNCTION = public.tsql_ne,
    COMMUTATOR = OPERATOR(public.<>), NEGATOR = OPERATOR(public.=));

-- 1 and 0 written into a bit (boolean) column: VALUES(..., 1, ...).
UPDATE pg_catalog.pg_cast SET castcontext = 'a'
 WHERE castsource = 'integer'::regtype AND casttarget = 'boolean'::regtype;

-- Text written into int, decimal, bit, date and datetime columns, T-SQL's way: an empty
-- string is 0, 0, false, 1900-01-01 and 1900-01-01 00:00. The stand-in sends an empty string
-- parameter as text (any other value goes untyped and the column reads it itself), so these
-- assignment casts are what turn '' into the column's type.
CREATE OR REPLACE FUNCTION public.tsql_to_int(text) RETURNS integer
    LANGUAGE sql IMMUTABLE STRICT AS $$
    SELECT CASE WHEN btrim($1) = '' THEN 0 ELSE btrim($1)::varchar::integer END $$;
CREATE OR REPLACE FUNCTION public.tsql_to_numeric(text) RETURNS numeric
    LANGUAGE sql IMMUTABLE STRICT AS $$
    SELECT CASE WHEN btrim($1) = '' THEN 0 ELSE btrim($1)::varchar::numeric END $$;
CREATE OR REPLACE FUNCTION public.tsql_to_boolean(text) RETURNS boolean
    LANGUAGE sql IMMUTABLE STRICT AS $$
    SELECT CASE WHEN btrim($1) = '' THEN false ELSE btrim($1)::varchar::boolean END $$;
CREATE OR REPLACE FUNCTION public.tsql_to_date(text) RETURNS date
    LANGUAGE sql STABLE STRICT AS $$
    SELECT CASE WHEN btrim($1) = '' THEN date '1900-01-01' ELSE btrim($1)::varchar::date END $$;
CREATE OR REPLACE FUNCTION public.tsql_to_timestamp(text) RETURNS timestamp
    LANGUAGE sql STABLE STRICT AS $$
    SELECT CASE WHEN btrim($1) = '' THEN timestamp '1900-01-01 00:00:00'
                ELSE btrim($1)::varchar::timestamp END $$;
CREATE CAST (text AS integer) WITH FUNCTION public.tsql_to_int(text) AS ASSIGNMENT;
CREATE CAST (text AS numeric) WITH FUNCTION public.tsql_to_numeric(text) AS ASSIGNMENT;
CREATE CAST (text AS boolean) WITH FUNCTION public.tsql_to_boolean(text) AS ASSIGNMENT;
CREATE CAST (text AS date) WITH FUNCTION public.tsql_to_date(text) AS ASSIGNMENT;
CREATE CAST (text AS timestamp) WITH FUNCTION public.tsql_to_timestamp(text) AS ASSIGNMENT;

-- SCOPE_IDENTITY(): the identity value that the session's last INSERT generated.
CREATE OR REPLACE FUNCTION public.scope_identity() RETURNS numeric
    LANGUAGE sql VOLATILE AS $$ SELECT lastval()::numeric $$;
