-- Schema of init_key.mdb (%SystemDrive%\focus\data\sp\init_key.mdb), as SQLite for the
-- OleDb stand-in. Create the file with:
--     sqlite3 init_key.mdb < init_key.sql
--
-- veldefen's frmMain.createVxd opens this file and calls Contruct.getNewContruct(conn, key)
-- (Nothing when no row has the key) and, after focus-s.vxd is written, Contruct.setCreateDate
-- (conn, key). Neither is written in the code, so this table follows from what they must carry:
-- the Contruct fields that Contruct.isSetData writes to the licence file, named as focus's
-- t_contruct names them (Contruct.saveToTable) where it has them, and typed as the code uses
-- the fields.
--
-- Not carried here: the licence-file keys the program sets on the machine itself
-- (SecurityInfo MacAddr and LastAccess, set by isSetData; ProtectKey, built by frmLicense;
-- HDDserial and UnInstalled, compared with the machine or set at uninstall).
--
-- No rows: no install ID is shipped.

CREATE TABLE t_contruct (
    init_key           TEXT PRIMARY KEY, -- the install ID, the two 4-character boxes joined
    -- [UserInfo]
    id                 TEXT,             -- ID (the licence ID veldefen asks to confirm)
    passwd             TEXT,             -- Passwd
    name               TEXT,             -- Name
    -- [ContructInfo]
    is_limited_student INTEGER,          -- isLimitedStudent (student limit / 10, 0 = none)
    dp                 INTEGER,          -- DP (CONTRUCT_DP_DETAIL)
    dj                 INTEGER,          -- DJ
    dh                 INTEGER,          -- DH
    trial_div          INTEGER,          -- TrialDiv (TRIAL_DIV)
    -- [SubjectInfo] (keys are subject codes, values True/False)
    kk                 BIT,              -- 27
    ek                 BIT,              -- 26
    -- [SecurityInfo]
    time_limit         DATETIME,         -- TimeLimit
    sp_no              INTEGER,          -- ServicePack
    student_only       INTEGER,          -- StudentOnly (RUN_SYMBOL)
    -- Written by Contruct.setCreateDate when the licence file has been made.
    create_date        DATETIME
);
