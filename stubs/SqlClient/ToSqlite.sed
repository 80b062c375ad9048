# Part of the SQL Server stand-in: turns the SQL Server schema into SQLite's dialect, the same rewrites
# that SqlClient.vb makes at run time (identity key, (max), case-insensitive nvarchar). Makes the file:
#   sed -Ef stubs/SqlClient/ToSqlite.sed database/LocalInformationSql.sql | sqlite3 FILE.mdf
s/int IDENTITY\(1,1\) NOT NULL PRIMARY KEY/INTEGER PRIMARY KEY AUTOINCREMENT/g
s/\(max\)//g
s/nvarchar(\([0-9]+\))?/& COLLATE NOCASE/g
