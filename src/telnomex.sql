-- The two tables of telnomex.mdb as they stand before the startup migration adds new_timestamp.
-- frmMain reads cycle_records by position (SELECT *), so the column order matters. spare1 to
-- spare3 are named by no code. Values from cycle_num on are text, as frmMain joins them to units.
CREATE TABLE cycle_records (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    firmware TEXT,
    unit INTEGER,
    serial TEXT,
    [timestamp] INTEGER,
    spare1 TEXT,
    spare2 TEXT,
    spare3 TEXT,
    cycle_num TEXT,
    sonozyme TEXT,
    frequency TEXT,
    leap TEXT,
    set_temp TEXT,
    user_min_temp TEXT,
    user_max_temp TEXT,
    cycle_start_temp TEXT,
    cycle_end_temp TEXT,
    cycle_min_temp TEXT,
    cycle_max_temp TEXT,
    set_time TEXT,
    run_time TEXT,
    power TEXT,
    status TEXT
);

CREATE TABLE system_records (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    firmware TEXT,
    unit INTEGER,
    serial TEXT,
    [timestamp] INTEGER,
    event TEXT,
    info TEXT
);
