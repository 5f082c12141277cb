-- Schema of the site database (<DbsFolder>/<app>.mdb, a SQLite file read through the OleDb
-- stand-in in stubs/OleDb) of the three programs (001, 003, 004): the tables and columns
-- their code uses. Create a database with: sqlite3 <DbsFolder>/<app>.mdb < Site.sql
-- Dates and times are TEXT (the code writes and compares them as text); flags are integers
-- 0/1 (Yes/No columns -1/0); Zoom_Level_From/To are INT (read back as Int32). Text compares
-- without case, as in Jet.

-- ===== Diagram tables (001, 003, 004) =====
CREATE TABLE SYMBOL_PROPERTY (
  Symbol_Tag_ID      INTEGER PRIMARY KEY,          -- set by code: Max+1, >= 10000 for user symbols
  Name               TEXT COLLATE NOCASE,          -- open/close pairs share one Name (2 rows)
  Descr              TEXT COLLATE NOCASE,
  Animation_Group_ID INTEGER DEFAULT 0,            -- -> ANIMATION_GROUPS.ID
  Open_Close_Type    TEXT COLLATE NOCASE,          -- 'O' | 'C' | 'N'
  Update_Date_Time   TEXT,                         -- culture date text, compared as text
  Palette_Name       TEXT COLLATE NOCASE,
  SOC                INTEGER,
  Symbol_Type_ID     INTEGER DEFAULT 0,            -- 1..10
  IS_System_Symbol   INTEGER DEFAULT 0             -- 0/1
);
CREATE INDEX SYMBOL_PROPERTY_Name ON SYMBOL_PROPERTY(Name);

CREATE TABLE SYMBOL_POSITION_PROPERTY (
  Symbol_Position_Tag_ID   INTEGER PRIMARY KEY AUTOINCREMENT,  -- AutoNumber; never supplied on INSERT
  Symbol_Tag_ID            INTEGER,                -- -> SYMBOL_PROPERTY
  Component_ID             INTEGER,                -- -> component table chosen by Symbol_Type_ID
  Is_Display_Always        INTEGER DEFAULT 0,      -- 0/1
  Zoom_Level_From          INT DEFAULT 0,          -- must read back as System.Int32
  Zoom_Level_To            INT DEFAULT 0,
  Execute_Type             TEXT COLLATE NOCASE,    -- ACTION|PROCESS|CAMERA|MAP|OPEN_PROPERTIES|NOTHING_CHECKED
  Executed_Obj_ID          INTEGER DEFAULT 0,
  Map_ID                   INTEGER,                -- -> Map.ID
  Diagram_Update_Date_Time TEXT,
  SOC                      INTEGER,
  Symbol_Positioned_Name   TEXT COLLATE NOCASE,
  Diagram_Name             TEXT COLLATE NOCASE     -- read only (001)
);
CREATE INDEX SPP_Map ON SYMBOL_POSITION_PROPERTY(Map_ID);
CREATE INDEX SPP_Tag ON SYMBOL_POSITION_PROPERTY(Symbol_Tag_ID);

CREATE TABLE ANIMATION_GROUPS (
  ID INTEGER PRIMARY KEY,
  Name TEXT COLLATE NOCASE,
  Symbol_Type_ID INTEGER,
  Is_Default INTEGER DEFAULT 0,
  -- keep this order; no other column name may start with "State"
  State1_Animation_ID INTEGER, State2_Animation_ID INTEGER, State3_Animation_ID INTEGER,
  State4_Animation_ID INTEGER, State5_Animation_ID INTEGER, State6_Animation_ID INTEGER,
  State7_Animation_ID INTEGER, State8_Animation_ID INTEGER, State9_Animation_ID INTEGER,
  State10_Animation_ID INTEGER, State11_Animation_ID INTEGER, State12_Animation_ID INTEGER
);

-- read from the MAIN db by 003 (DDSDB.vb:460); 004 reads the same table from Param
CREATE TABLE COMPONENT_ANIMATION_STATES (
  ID INTEGER, Lang TEXT COLLATE NOCASE, Symbol_Type_ID INTEGER,
  AnimationStatusName TEXT COLLATE NOCASE, AnimationStatusID INTEGER, Caption TEXT,
  PRIMARY KEY (ID, Lang)
);

CREATE TABLE USERS_PROFILE (
  User_ID INTEGER PRIMARY KEY,
  Is_Networks_Layer_Visible INTEGER, Is_Controllers_Layer_Visible INTEGER,
  Is_Doors_Layer_Visible INTEGER, Is_Inputs_Layer_Visible INTEGER,
  Is_Outputs_Layer_Visible INTEGER, Is_Cameras_Layer_Visible INTEGER,
  Diagram_Magnification INTEGER, Overview_Top INTEGER, Overview_Left INTEGER,
  Overview_Width INTEGER, Overview_Height INTEGER,
  Last_Recently_Inused_Map_ID INTEGER
);

-- ===== Am5 configuration tables (read only, except the Map overview columns) =====
CREATE TABLE Map (
  ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, File TEXT COLLATE NOCASE,
  SOC INTEGER DEFAULT 0, "Default" INTEGER DEFAULT 0,
  Diagram_Magnification INTEGER, Overview_Top INTEGER, Overview_Left INTEGER,
  Overview_Height INTEGER, Overview_Width INTEGER
);
CREATE TABLE Reader (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER,
  Num INTEGER, Controller INTEGER, DOOR_Contact INTEGER, Adr_Relay1 INTEGER);
CREATE TABLE Input (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER,
  Num INTEGER, Controller INTEGER, Actual_mode INTEGER,
  Instruction TEXT);                 -- optional column; if absent Alarm.Instr_DSP is used
CREATE TABLE Output (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER,
  Num INTEGER, Controller INTEGER);
CREATE TABLE Controller (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER,
  ID_NET INTEGER, Address INTEGER, Active INTEGER DEFAULT 1, PollingOK INTEGER DEFAULT 1);
CREATE TABLE Network (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER);
CREATE TABLE Camera  (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER);
CREATE TABLE IGRP    (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER);
CREATE TABLE Join_Input (IGRP INTEGER, ID_Input INTEGER, PRIMARY KEY (IGRP, ID_Input));
CREATE TABLE Action  (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER,
  Type INTEGER, Des1 TEXT, Des2 TEXT, Des4 TEXT);
CREATE TABLE Process (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, SOC INTEGER);
CREATE TABLE Alarm   (Input INTEGER, WP INTEGER, ehp INTEGER, Instr_DSP TEXT);
CREATE TABLE ehp (ID INTEGER PRIMARY KEY, active INTEGER);          -- -1/1 = active
CREATE TABLE WP  (ID INTEGER PRIMARY KEY,
  DLP1 INTEGER, DLP2 INTEGER, DLP3 INTEGER, DLP4 INTEGER,
  DLP5 INTEGER, DLP6 INTEGER, DLP7 INTEGER, DLP8 INTEGER);
CREATE TABLE DLYPRG (ID INTEGER PRIMARY KEY,
  Start1 TEXT, End1 TEXT, Start2 TEXT, End2 TEXT,
  Start3 TEXT, End3 TEXT, Start4 TEXT, End4 TEXT);                  -- 'HH:mm:ss'
CREATE TABLE Holiday ("date" TEXT, Each_year INTEGER, SOC INTEGER); -- 'yyyy-MM-dd', -1/0
CREATE TABLE SOC (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, ManagedBy INTEGER);
CREATE TABLE PC  (ID INTEGER PRIMARY KEY, PC_Name TEXT COLLATE NOCASE, SOC INTEGER);
CREATE TABLE USERSOC (USER_ID INTEGER, SOC_ID INTEGER, Mode INTEGER,
  PRIMARY KEY (USER_ID, SOC_ID));
CREATE TABLE "USER" (ID INTEGER PRIMARY KEY, "Level" INTEGER);
CREATE TABLE AUTLVL (ID INTEGER PRIMARY KEY, Name TEXT COLLATE NOCASE, AllScreen INTEGER);
CREATE TABLE AUTSCN (Authlvl INTEGER, Menu TEXT COLLATE NOCASE, Mode INTEGER,
  PRIMARY KEY (Authlvl, Menu));
CREATE TABLE externalGroupStatus (controllerID INTEGER, groupID INTEGER,
  armStatus INTEGER, alarmStatus INTEGER, updateDate TEXT,
  PRIMARY KEY (controllerID, groupID));
