-- A few captions of the alarm monitor in English (Param.mdb, inserted after
-- 001_CollectionBase/src/Database/Param.sql); captions with no row stay empty.
INSERT INTO Multilang (Field, Lang, Screen, Caption) VALUES
  ('lblVersion', 'EN', 'frmAbout', 'Version');
