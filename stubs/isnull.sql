-- Stand-in for SQL Server's built-in two-argument IsNull(value, replacement), which the program's given
-- SQL uses; PostgreSQL has COALESCE instead. Loaded by setup.sh into the program's database.
CREATE OR REPLACE FUNCTION isnull(anyelement, anyelement) RETURNS anyelement
    AS 'SELECT COALESCE($1, $2)' LANGUAGE sql IMMUTABLE;
