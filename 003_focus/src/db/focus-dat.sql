-- Schema of focus.dat, the login database beside the program (Application.StartupPath\focus.dat,
-- modCommon.FILE_PASS_DB), as SQLite for the OleDb stand-in. frmLogin connects to it and checks
-- the user through users/userInfo.isExists. Create the file with:
--     sqlite3 focus.dat < focus-dat.sql
--
-- Users. users/userInfo: isExists (name, authority, start_code WHERE id AND pw), getAllData,
-- DeleteData (WHERE id), AddData (positional INSERT: id, pw, name, authority, start_code, so
-- the column order matters). authority is USER_AUTHORITIES (0-3), start_code
-- USER_STARTUP_FORM (0-1). Shipped with no user.
CREATE TABLE t_user (
    id         TEXT PRIMARY KEY,
    pw         TEXT,
    name       TEXT,
    authority  INTEGER,
    start_code INTEGER
);
