-- Schema of focus-s.mdb (%SystemDrive%\focus\focus-s.mdb), as SQLite for the OleDb stand-in.
-- Derived from the SQL and the typed reads in the code. Create the file with:
--     sqlite3 focus-s.mdb < focus-s.sql
--
-- Types: INTEGER (Integer and Long reads), TEXT, DATETIME, BIT (Boolean reads). No column is
-- read as Single except fb_period.average_correct, which the upgrade adds.
--
-- Left out on purpose: the columns that the code's own upgrade adds at every connect
-- (dbModifies/uTplan.vb, run by modDB.ConnectToMDB through dbModifyLaunch), so that the
-- upgrade runs on a fresh file:
--     t_plan.display_seq          ALTER TABLE ... ADD COLUMN display_seq long (then set to 0)
--     fb_period.period_sub_name   ALTER TABLE ... ADD COLUMN period_sub_name text(50)
--     fb_period.average_correct   ALTER TABLE ... ADD COLUMN average_correct single
-- The three run in one Try: t_plan must exist, or the failed first ALTER skips the other two.
--
-- Not here: t_user (users/userInfo.vb). frmLogin reads it from focus.dat beside the
-- program, not from this file; its schema is focus-dat.sql.

------------------------------------------------------------------------------------------------
-- Settings
------------------------------------------------------------------------------------------------

-- A single-row table: every getter reads the first row, every UPDATE has no WHERE.
-- Read by config/clsConfig.vb (all columns), frmMain.Connect (master_path, mdb_path),
-- utils/themeItem.getThemeInfo (app_code), config/AppearItem (app_code join),
-- prints/printItem (print_date_div, print_logo_div), forms/modFormCommon.getSchoolName
-- (school_name), and 001_disc2setup frmMain.getConfigLineFromDB (lsdt_path, material_path).
CREATE TABLE m_config (
    max_period            INTEGER,
    app_code              INTEGER,
    school_name           TEXT,
    using_pen_device      INTEGER,
    show_child_button     INTEGER,
    mdb_path              TEXT,
    master_path           TEXT,
    print_date_div        INTEGER,
    print_logo_div        INTEGER,
    preview_program_div   INTEGER,
    print_program_div     INTEGER,
    show_result_div       INTEGER,
    show_result_months    INTEGER,
    show_result_date      DATETIME,
    print_st_div          INTEGER,
    show_correct_rate_div INTEGER,
    lsdt_path             TEXT,
    material_path         TEXT,
    rec_report_sum_div    INTEGER,
    multi_print_div       INTEGER,
    batch_print_div       INTEGER,
    is_notice_multiprint  INTEGER,
    is_show_grid          INTEGER,
    is_show_learning      BIT,
    login_background      TEXT,
    login_school_name     TEXT,
    warning_print_pages   INTEGER
);

-- Themes. Read by utils/themeItem.getAppData (SELECT * WHERE app_code) and
-- config/AppearItem (getData, getAllData, getLogoPath, getRankImagePath, updateData).
CREATE TABLE m_appearance (
    app_code         INTEGER PRIMARY KEY,
    name             TEXT,
    back             INTEGER,
    fore_label       INTEGER,
    fore_button      INTEGER,
    border_button    INTEGER,
    grid_size        INTEGER,
    logo_path_scrn   TEXT,
    logo_path_print  TEXT,
    logo_path_pdf    TEXT,
    comment_perfect  TEXT,
    sound_perfect    TEXT,
    image_perfect    TEXT,
    comment_passed   TEXT,
    sound_passed     TEXT,
    image_passed     TEXT,
    comment_rejected TEXT,
    sound_rejected   TEXT,
    image_rejected   TEXT,
    comment_learning TEXT,
    sound_learning   TEXT,
    image_learning   TEXT,
    image_rank1      TEXT,
    image_rank2      TEXT,
    image_rank3      TEXT
);

-- Per-control theme settings. Read by utils/themeItem.getSubItem.
CREATE TABLE m_control_app (
    app_code     INTEGER,
    form_name    TEXT,
    control_name TEXT,
    font_color   INTEGER,
    font_size    INTEGER,
    back_color   INTEGER
);

-- Licence state, rewritten at each start (DELETE then one positional INSERT, so the column
-- order matters). Written by contructs/Contruct.saveToTable, read by
-- Contruct.isConnectiveMDB. Shipped empty.
CREATE TABLE t_contruct (
    is_limited_student INTEGER,
    dp                 INTEGER,
    dj                 INTEGER,
    dh                 INTEGER,
    kk                 INTEGER,
    ek                 INTEGER,
    time_limit         DATETIME,
    sp_no              INTEGER,
    id                 TEXT,
    passwd             TEXT,
    name               TEXT,
    student_only       INTEGER,
    secA               TEXT,
    secV               TEXT,
    protect_key        TEXT
);

------------------------------------------------------------------------------------------------
-- Review of test results (feedbacks/*)
------------------------------------------------------------------------------------------------

-- Tests. Read and written by feedbacks/fbTestItem. Looked up by (test_code, test_div), but no
-- key: test codes come from the import file, and the import inserts a test again when its
-- rows are not contiguous (ImportAnalyzedDataWithoutExcel).
CREATE TABLE fb_test (
    test_code         INTEGER,
    test_div          INTEGER,
    test_name         TEXT,
    tested_date       DATETIME,
    sch_code          INTEGER,
    level_code        INTEGER,
    subject_code      INTEGER,
    int_sch_level     INTEGER,
    int_division_code INTEGER,
    int_section_code  INTEGER,
    test_subject_code INTEGER
);

-- Questions of a test. feedbacks/fbPeriodItem (getAllData, bulkAddData, getPeriodBigNames),
-- fbTestItem (getTestPeriodInfo, deleteAllData), subjects/intPeriodItem.copyToFB.
-- period_sub_name and average_correct come from the upgrade (see the top).
CREATE TABLE fb_period (
    test_code       INTEGER,
    test_div        INTEGER,
    period_code     INTEGER,
    period_name     TEXT,
    question_count  INTEGER,
    question_point  INTEGER,
    question_level  INTEGER,
    period_big_name TEXT
);

-- Scores per student and question. feedbacks/fbResultItem, fbTestItem (joins with t_student),
-- students/studentItem.getClassesByFBtest, subjects/intPeriodItem.setScore.
CREATE TABLE fb_result (
    unq_code    TEXT,
    test_code   INTEGER,
    test_div    INTEGER,
    period_code INTEGER,
    score       INTEGER
);

-- Review units per question. feedbacks/fbPeriodItem.getReviewItems,
-- subjects/intReviewItem (copyToTreview, importFromFeedback), fbTestItem.deleteAllData.
CREATE TABLE t_review (
    test_code     INTEGER,
    test_div      INTEGER,
    period_code   INTEGER,
    seq_no        INTEGER,
    subject_code  INTEGER,
    sch_level     INTEGER,
    division_code INTEGER,
    section_code  INTEGER
);

-- Rate thresholds and level names (first row only). feedbacks/fbRateItem.getItem,
-- fbResultSymbol (getData, setData).
CREATE TABLE fb_rate (
    rate_good      INTEGER,
    rate_normal    INTEGER,
    rate_bad       INTEGER,
    level_esy_name TEXT,
    level_nml_name TEXT,
    level_dif_name TEXT
);

-- Review settings (first row only). config/fbConfig (review_rate). fbConfig's
-- getSelectedStatus/setSelectedStatus take the column name as an argument and have no caller.
CREATE TABLE fb_config (
    review_rate INTEGER
);

-- Test subjects. feedbacks/fbTestSubject.getTestSubject (used by the import for file names).
CREATE TABLE m_test_subject (
    subject_code INTEGER PRIMARY KEY,
    subject_name TEXT
);

-- Students by class per school year. feedbacks/fbStudentItem (no caller); column names are
-- built by fbStudentClassItem.getClassFieldName: s1..s6 and j1..j3, each with
-- _s_code (String), _c_code (String) and _no (Integer).
CREATE TABLE fb_student (
    unq_code TEXT,
    st_name  TEXT,
    st_sex   INTEGER,
    j3year   INTEGER,
    s1_s_code TEXT, s1_c_code TEXT, s1_no INTEGER,
    s2_s_code TEXT, s2_c_code TEXT, s2_no INTEGER,
    s3_s_code TEXT, s3_c_code TEXT, s3_no INTEGER,
    s4_s_code TEXT, s4_c_code TEXT, s4_no INTEGER,
    s5_s_code TEXT, s5_c_code TEXT, s5_no INTEGER,
    s6_s_code TEXT, s6_c_code TEXT, s6_no INTEGER,
    j1_s_code TEXT, j1_c_code TEXT, j1_no INTEGER,
    j2_s_code TEXT, j2_c_code TEXT, j2_no INTEGER,
    j3_s_code TEXT, j3_c_code TEXT, j3_no INTEGER
);

------------------------------------------------------------------------------------------------
-- Students and teachers (students/*)
------------------------------------------------------------------------------------------------

-- Students. students/studentItem, studentCtrl, studentExport, feedbacks/fbTestItem,
-- frmMain (count, getOverUnqNo). unq_code is a number kept as text: the import adds
-- MAX(CLng(unq_code))+1 as a string; the CSV import updates or adds by unq_code.
-- class_name, sch_name, parent_name, l_name, f_name, l_name_kana, f_name_kana are read only
-- by studentExport (no caller).
CREATE TABLE t_student (
    unq_code    TEXT PRIMARY KEY,
    unq_no      INTEGER,
    st_no       INTEGER,
    name        TEXT,
    sch_code    INTEGER,
    level_code  INTEGER,
    class       TEXT,
    sheet_no    INTEGER,
    sex         INTEGER,
    room_code   INTEGER,
    room_name   TEXT,
    school_code TEXT,
    school_name TEXT,
    person_code TEXT,
    is_active   BIT,
    stop_date   DATETIME,
    class_name  TEXT,
    sch_name    TEXT,
    parent_name TEXT,
    l_name      TEXT,
    f_name      TEXT,
    l_name_kana TEXT,
    f_name_kana TEXT
);

-- Student types. students/studentCtrl (studentDivItem).
CREATE TABLE m_student_type (
    type_no   INTEGER PRIMARY KEY,
    type_name TEXT
);

-- Teachers. students/teacherItem (update if the code exists, else insert);
-- prints/historyItem reads teacher_code.
CREATE TABLE m_teacher (
    teacher_code INTEGER PRIMARY KEY,
    teacher_name TEXT
);

-- Per-student tables that studentItem.Delete empties for a student in one transaction
-- (frmDeleteStudents); every one must exist. The key values bound are the student's
-- unq_code strings.
-- t_active: also counted by studentCtrl.isExistsActive and studentItem.getIsActive.
CREATE TABLE t_active       (st_no TEXT);
CREATE TABLE t_passed_line  (unq_no TEXT);
CREATE TABLE t_attend_rec   (unq_no TEXT);
CREATE TABLE t_batch_student (unq_no TEXT);
CREATE TABLE t_group_member (unq_code TEXT);
CREATE TABLE t_plan_course  (unq_no TEXT);

-- Plans. studentItem.Delete, subjects/progressItem.isHavingPlan (pattern_code).
-- display_seq comes from the upgrade (see the top).
CREATE TABLE t_plan (
    unq_no       TEXT,
    pattern_code INTEGER
);

-- Current study position. students/studentItem.setLastStudyInfo, Delete.
CREATE TABLE t_cur (
    unq_no        TEXT,
    plan_code     INTEGER,
    is_active     BIT,
    subject_code  INTEGER,
    division_code INTEGER,
    section_code  INTEGER,
    question_code INTEGER,
    step          INTEGER,
    progress_code INTEGER,
    is_new        BIT
);

-- Scoring results. subjects/divisionItem.isTried, sectionctrl (sectionItem.isTried),
-- questionItem.getTriedDate (MAX(scored_date)), studentItem.Delete.
CREATE TABLE t_result (
    unq_no        TEXT,
    subject_code  INTEGER,
    division_code INTEGER,
    section_code  INTEGER,
    question_code INTEGER,
    step          INTEGER,
    plan_code     INTEGER,
    scored_date   DATETIME
);

------------------------------------------------------------------------------------------------
-- Teaching material (subjects/*)
------------------------------------------------------------------------------------------------

-- Subjects. subjects/subjectItem, subjectCtrl, contructs/Contruct.isExistsPlus.
CREATE TABLE m_subject (
    subject_code INTEGER PRIMARY KEY,
    subject_name TEXT,
    grade_div    INTEGER
);

-- Divisions. subjects/divisionItem, subject_divisionItem, subjectCtrl.
CREATE TABLE m_division (
    subject_code   INTEGER,
    sch_level_code INTEGER,
    division_code  INTEGER,
    division_name  TEXT,
    description    TEXT,
    show_seq       INTEGER,
    is_show        BIT
);

-- Sections. subjects/sectionctrl (sectionItem), subjectCtrl, subjectItem.
CREATE TABLE m_section (
    subject_code  INTEGER,
    sch_level     INTEGER,
    division_code INTEGER,
    section_code  INTEGER,
    section_name  TEXT,
    description   TEXT,
    level_name    TEXT
);

-- Question sheets. subjects/questionItem, sectionctrl, subjectCtrl.
CREATE TABLE m_question (
    subject_code   INTEGER,
    sch_level      INTEGER,
    division_code  INTEGER,
    section_code   INTEGER,
    question_code  INTEGER,
    step           INTEGER,
    question_name  TEXT,
    question_count INTEGER,
    folder_path    TEXT,
    pdf_q          TEXT,
    pdf_a          TEXT,
    question_pages INTEGER,
    answer_pages   INTEGER,
    print_format   INTEGER,
    vender_div     INTEGER,
    training_div   INTEGER
);

-- Steps. subjects/stepItem, questionItem.getLevelName, prints/printItem (print_div).
CREATE TABLE m_step (
    step       INTEGER PRIMARY KEY,
    name       TEXT,
    print_div  INTEGER,
    score_div  INTEGER
);

-- Textbooks. subjects/textbookItem, subjectItem (subjectTextbook).
CREATE TABLE m_textbook (
    subject_code  INTEGER,
    textbook_code INTEGER,
    textbook_name TEXT
);

-- Textbooks per student. subjects/textbookItem (reads unq_no as String), subjectItem,
-- studentItem.Delete.
CREATE TABLE t_textbook (
    unq_no        TEXT,
    subject_code  INTEGER,
    textbook_code INTEGER
);

-- Progress patterns (progress_code is MAX+1). subjects/progressItem; positional INSERT,
-- so the column order matters.
CREATE TABLE t_progress (
    progress_code INTEGER PRIMARY KEY,
    progress_name TEXT
);

-- Steps of a progress pattern. subjects/progressItem (positional INSERT: code, step),
-- sectionctrl (stepCtrl.getStepCodes).
CREATE TABLE t_progress_rec (
    progress_code INTEGER,
    step          INTEGER
);

-- Group-test divisions. subjects/intDivisionItem.
CREATE TABLE m_int_division (
    subject_code   INTEGER,
    sch_level_code INTEGER,
    division_code  INTEGER,
    division_name  TEXT,
    description    TEXT
);

-- Group-test sections. Only subjectItem.getAllIntSubjectBySchoolLevel reads it, and only
-- these two columns (SELECT DISTINCT subject_code ... WHERE sch_level).
CREATE TABLE m_int_section (
    subject_code INTEGER,
    sch_level    INTEGER
);

-- Group-test lesson units. subjects/intPeriodItem.getAllPeriodData.
CREATE TABLE m_int_period (
    subject_code   INTEGER,
    sch_level      INTEGER,
    division_code  INTEGER,
    section_code   INTEGER,
    period_code    INTEGER,
    period_name    TEXT,
    period_level   INTEGER,
    question_count INTEGER,
    question_point INTEGER
);

-- Group-test review units. subjects/intReviewItem.getAllData.
CREATE TABLE m_int_review (
    subject_code      INTEGER,
    sch_level         INTEGER,
    division_code     INTEGER,
    section_code      INTEGER,
    period_code       INTEGER,
    seq_no            INTEGER,
    rev_subject_code  INTEGER,
    rev_sch_level     INTEGER,
    rev_division_code INTEGER,
    rev_section_code  INTEGER
);

------------------------------------------------------------------------------------------------
-- Print history (prints/historyItem; seq_no is MAX+1 per print_date)
------------------------------------------------------------------------------------------------

CREATE TABLE t_print (
    print_date       DATETIME,
    seq_no           INTEGER,
    subject_code     INTEGER,
    sch_level_code   INTEGER,
    division_code    INTEGER,
    section_code     INTEGER,
    question_code    INTEGER,
    step             INTEGER,
    qa               INTEGER,
    subject_name     TEXT,
    sch_level_name   TEXT,
    division_name    TEXT,
    section_name     TEXT,
    question_name    TEXT,
    target_sch_level INTEGER,
    target_class     TEXT,
    target_unq_code  TEXT,
    test_code        INTEGER,
    teacher_code     INTEGER,
    print_pages      INTEGER,
    PRIMARY KEY (print_date, seq_no)
);

------------------------------------------------------------------------------------------------
-- Rows the start needs
------------------------------------------------------------------------------------------------

-- The settings row. frmMain.Connect shows an error without it, and the UPDATEs that
-- focusPath.cfg triggers (lsdt=..., materials=...) change nothing without it.
--   mdb_path, master_path ''   stay on the default database (a parent start reconnects only
--                               when mdb_path is not empty)
--   lsdt_path, material_path '' filled at start from %SystemDrive%\focus\focusPath.cfg
--                               (frmMain.isResetPublicPath); an empty value stops the start
--                               (clsConfig.getLsdtPath 366 / getEtrMaterialPath 368), and
--                               disc2setup falls back to its own defaults
--   app_code 0                  theme 0: Windows colours, setTheme changes nothing
--   preview_program_div 0,
--   print_program_div 0         PRINT_PROGRAM_DIV.Auto: chosen from the .pdf association
--   print_date_div 0, print_logo_div 0, using_pen_device 0, show_child_button 0,
--   show_result_div 0           the first value of each; these getters reject NULL
--   warning_print_pages 500     clsConfig.getWarningPrintPages' own value for no setting;
--                               it rejects NULL
-- Every other column stays NULL: its getter has a default for NULL.
INSERT INTO m_config (app_code, mdb_path, master_path, lsdt_path, material_path,
                      preview_program_div, print_program_div, print_date_div, print_logo_div,
                      using_pen_device, show_child_button, show_result_div, warning_print_pages)
VALUES (0, '', '', '', '', 0, 0, 0, 0, 0, 0, 0, 500);

-- The theme named by m_config.app_code. themeItem.getAppData raises warning 7 without it;
-- AppearItem reads name with no NULL allowed. For theme 0 the colour columns are not read.
INSERT INTO m_appearance (app_code, name) VALUES (0, '');

------------------------------------------------------------------------------------------------
-- Rows the review forms need (frmFBAll, frmFBPerson, frmFBClass)
------------------------------------------------------------------------------------------------

-- The symbol thresholds. Settings, not imported data: the code reads the first row and only
-- ever UPDATEs it (fbResultSymbol.setData, no INSERT anywhere), and the review forms fail in
-- their Load without it (fbResultSymbol.getData returns Nothing). A rate up to rate_bad shows
-- ×, up to rate_normal △, above it ◯; fbRateItem.getRate counts a rate above rate_good as
-- Unknown, so rate_good is 100. 30 and 60 are the review range the forms start with
-- (frmFBAll INITIAL_RESULT_FROM/TO). The level names have no reader and stay NULL.
INSERT INTO fb_rate (rate_good, rate_normal, rate_bad) VALUES (100, 60, 30);

-- The review rate. Read from the first row (0 without one) and saved by frmFBClass on close
-- with an UPDATE only, which changes nothing without a row. 0 is what an empty table reads as.
INSERT INTO fb_config (review_rate) VALUES (0);
