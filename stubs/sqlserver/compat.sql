-- T-SQL compatibility objects of the SQL Server stand-in (PostgreSQL 15), written for Séquoia from the
-- SQL of its files: the functions and operators that its statements call, and the catalogue views
-- that they read. Loaded by start.sh into each database before db/*.sql.

-- Object and schema names compare without regard to case, as under a SQL Server CI collation.
CREATE EXTENSION IF NOT EXISTS citext;

CREATE SCHEMA dbo;
CREATE SCHEMA sys;

-- ISNULL(x, y); anycompatible lets ISNULL(BLOQUE, 0) mix smallint and integer as SQL Server does.
CREATE FUNCTION isnull(a anycompatible, b anycompatible) RETURNS anycompatible
    LANGUAGE sql IMMUTABLE AS 'SELECT coalesce(a, b)';

-- USER_NAME(): 'dbo' for the owner of the database, else the login's role.
CREATE FUNCTION user_name() RETURNS text LANGUAGE sql STABLE AS $$
    SELECT CASE WHEN d.datdba = r.oid THEN 'dbo' ELSE r.rolname::text END
    FROM pg_database d, pg_roles r
    WHERE d.datname = current_database() AND r.rolname = current_user $$;

-- USER_ID(name): the principal that owns a schema in sys.schemas.
CREATE FUNCTION user_id(p_name text) RETURNS integer LANGUAGE sql STABLE AS $$
    SELECT CASE WHEN p_name = 'dbo'
        THEN (SELECT datdba::integer FROM pg_database WHERE datname = current_database())
        ELSE (SELECT oid::integer FROM pg_roles WHERE rolname = p_name) END $$;

CREATE FUNCTION getdate() RETURNS timestamp LANGUAGE sql STABLE AS 'SELECT localtimestamp';

CREATE FUNCTION newid() RETURNS uuid LANGUAGE sql VOLATILE AS 'SELECT gen_random_uuid()';

-- PATINDEX('%pattern%', s): position of the first match, 0 when none (LIKE without escape character).
CREATE FUNCTION patindex(p text, s text) RETURNS integer LANGUAGE plpgsql IMMUTABLE AS $$
BEGIN
    IF left(p, 1) <> '%' THEN
        RETURN CASE WHEN s LIKE p ESCAPE '' THEN 1 ELSE 0 END;
    END IF;
    FOR i IN 1 .. coalesce(length(s), 0) LOOP
        IF substr(s, i) LIKE substr(p, 2) ESCAPE '' THEN
            RETURN i;
        END IF;
    END LOOP;
    RETURN 0;
END $$;

-- 'a' + 'b' concatenates; GETDATE() + n adds n days.
CREATE FUNCTION tsql_concat(a text, b text) RETURNS text LANGUAGE sql IMMUTABLE AS 'SELECT a || b';
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = tsql_concat);

CREATE FUNCTION tsql_add_days(d timestamp, n integer) RETURNS timestamp
    LANGUAGE sql IMMUTABLE AS 'SELECT d + n * interval ''1 day''';
CREATE OPERATOR + (LEFTARG = timestamp, RIGHTARG = integer, FUNCTION = tsql_add_days);

-- dbo.sysobjects: the tables (U), views (V), procedures (P: functions returning void or rows) and
-- scalar functions (FN) of the schema public.
CREATE VIEW dbo.sysobjects AS
    SELECT c.relname::citext AS name, c.oid::integer AS id,
           CASE c.relkind WHEN 'v' THEN 'V' ELSE 'U' END AS xtype
    FROM pg_class c
    WHERE c.relnamespace = 'public'::regnamespace AND c.relkind IN ('r', 'v', 'p')
    UNION ALL
    SELECT p.proname::citext, p.oid::integer,
           CASE WHEN p.prorettype = 'void'::regtype OR p.proretset THEN 'P' ELSE 'FN' END
    FROM pg_proc p
    WHERE p.pronamespace = 'public'::regnamespace;

CREATE VIEW sys.schemas AS
    SELECT n.nspname::citext AS name, n.nspowner::integer AS principal_id
    FROM pg_namespace n;

-- sys.sql_modules: the text of each view of the schema public, as CREATE VIEW.
CREATE VIEW sys.sql_modules AS
    SELECT c.oid::integer AS object_id, 'CREATE VIEW ' || c.relname || ' AS ' || pg_get_viewdef(c.oid) AS definition
    FROM pg_class c
    WHERE c.relnamespace = 'public'::regnamespace AND c.relkind = 'v';

-- As SQL Server's catalogue views, readable by every user.
GRANT USAGE ON SCHEMA dbo, sys TO PUBLIC;
GRANT SELECT ON dbo.sysobjects, sys.schemas, sys.sql_modules TO PUBLIC;
