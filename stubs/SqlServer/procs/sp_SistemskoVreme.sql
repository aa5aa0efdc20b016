-- sp_SistemskoVreme @SysVreme DateTime OUTPUT: the server's date and time, taken as "now".
-- Procedure file of the SQL Server stand-in (convention at the top of SqlRunner.cs): statements run in
-- order with the caller's @parameters bound; a SELECT of columns named "@..." sets those parameters.
SELECT datetime('now', 'localtime') AS "@SysVreme";
