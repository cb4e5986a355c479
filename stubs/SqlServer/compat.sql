-- Stand-in for Microsoft SQL Server: objects created once per database (by its owner) so PostgreSQL accepts
-- the project's T-SQL unchanged. LIKE is made case-insensitive by the stand-in (-> ILIKE).
CREATE SCHEMA IF NOT EXISTS dbo;

-- ISNULL(a, b)
CREATE OR REPLACE FUNCTION public.isnull(anycompatible, anycompatible) RETURNS anycompatible
  LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';

-- 'a' + 'b'
CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);

-- DATETIME and IMAGE column types
CREATE DOMAIN public.datetime AS timestamp(3);
CREATE DOMAIN public.image AS bytea;

-- GETDATE(), LEN(s), SCOPE_IDENTITY()
CREATE OR REPLACE FUNCTION public.getdate() RETURNS timestamp(3)
  LANGUAGE sql VOLATILE AS 'SELECT clock_timestamp()::timestamp(3)';
CREATE OR REPLACE FUNCTION public.len(text) RETURNS int
  LANGUAGE sql IMMUTABLE AS 'SELECT length(rtrim($1))';
CREATE OR REPLACE FUNCTION public.scope_identity() RETURNS numeric
  LANGUAGE sql VOLATILE AS 'SELECT lastval()::numeric';
