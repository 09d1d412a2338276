-- Part of the SQL Server stand-in: the T-SQL functions that the library's SQL calls.
CREATE FUNCTION isnull(anycompatible, anycompatible) RETURNS anycompatible
    LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';

CREATE FUNCTION getdate() RETURNS timestamp
    LANGUAGE sql STABLE AS 'SELECT localtimestamp';

CREATE FUNCTION dateadd(text, integer, timestamp) RETURNS timestamp
    LANGUAGE sql IMMUTABLE AS $$
    SELECT $3 + CASE lower($1)
        WHEN 'yy' THEN make_interval(years => $2) WHEN 'yyyy' THEN make_interval(years => $2) WHEN 'year' THEN make_interval(years => $2)
        WHEN 'mm' THEN make_interval(months => $2) WHEN 'm' THEN make_interval(months => $2) WHEN 'month' THEN make_interval(months => $2)
        ELSE make_interval(days => $2) END
$$;
