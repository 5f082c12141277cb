-- Schema of Param.mdb (in the program folder; a SQLite file read through the OleDb stand-in in
-- stubs/OleDb): the captions of every screen per language, and the animation states that
-- the symbol builder (004) reads. Create it with:  sqlite3 <program folder>/Param.mdb < Param.sql
-- Text compares without case, as in Jet (screens are spelled frmLOG and FrmLOG).

CREATE TABLE Multilang (Field TEXT COLLATE NOCASE, Lang TEXT COLLATE NOCASE,
  Screen TEXT COLLATE NOCASE, Caption TEXT);
CREATE INDEX Multilang_key ON Multilang(Field, Lang, Screen);
CREATE TABLE COMPONENT_ANIMATION_STATES (
  ID INTEGER, Lang TEXT COLLATE NOCASE, Symbol_Type_ID INTEGER,
  AnimationStatusName TEXT COLLATE NOCASE, AnimationStatusID INTEGER, Caption TEXT,
  PRIMARY KEY (ID, Symbol_Type_ID, Lang));
