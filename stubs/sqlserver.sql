-- Stand-in for SQL Server (which can't be had here): the SQL Server built-ins that the
-- program's queries call, added to PostgreSQL.
create or replace function isnull(anycompatible, anycompatible) returns anycompatible
  language sql immutable as 'select coalesce($1, $2)';
create or replace function len(text) returns int
  language sql immutable as 'select length(rtrim($1))';
