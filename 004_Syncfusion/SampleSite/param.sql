-- Rows of the sample site's Param.mdb, after 001's Database/Param.sql (start.sh): the symbol
-- builder's captions and the door animation states (AnimationStatusID 1 physical, 2 armed,
-- 3 relay, 4 alarm; AnimationStatusName and Caption are the keys the builder translates).
INSERT INTO Multilang VALUES
  ('DOORS_ANIMATION', 'EN', 'frmSymbolBuilder', 'Door animation'),
  ('INPUTS_ANIMATION', 'EN', 'frmSymbolBuilder', 'Input animation'),
  ('OUTPUTS_ANIMATION', 'EN', 'frmSymbolBuilder', 'Output animation'),
  ('RENAME_SYMBOL_TITLE', 'EN', 'frmSymbolBuilder', 'Rename symbol'),
  ('INSERT_ANOTHER_NAME', 'EN', 'frmSymbolBuilder', 'This name is in use: insert another name'),
  ('PHYSICAL_STATUS', 'EN', 'frmSymbolBuilder', 'Physical'),
  ('ARMED_STATUS', 'EN', 'frmSymbolBuilder', 'Armed'),
  ('RELAY_STATUS', 'EN', 'frmSymbolBuilder', 'Relay'),
  ('ALARM_STATUS', 'EN', 'frmSymbolBuilder', 'Alarm'),
  ('OPEN', 'EN', 'frmSymbolBuilder', 'Open'),
  ('CLOSE', 'EN', 'frmSymbolBuilder', 'Closed'),
  ('ARMED', 'EN', 'frmSymbolBuilder', 'Armed'),
  ('NOT_ARMED', 'EN', 'frmSymbolBuilder', 'Not armed'),
  ('RELAY_ON', 'EN', 'frmSymbolBuilder', 'Relay on'),
  ('RELAY_OFF', 'EN', 'frmSymbolBuilder', 'Relay off'),
  ('RELAY_ALWAYS_OPEN', 'EN', 'frmSymbolBuilder', 'Relay always open'),
  ('RELAY_ALWAYS_CLOSED', 'EN', 'frmSymbolBuilder', 'Relay always closed'),
  ('NEW_ALARM_FORCED', 'EN', 'frmSymbolBuilder', 'Forced'),
  ('NEW_ALARM_LEFT_OPEN_TOO_LONG', 'EN', 'frmSymbolBuilder', 'Left open too long'),
  ('ACKNOWLEDGE', 'EN', 'frmSymbolBuilder', 'Acknowledged'),
  ('CONFIRMED', 'EN', 'frmSymbolBuilder', 'Confirmed');
INSERT INTO COMPONENT_ANIMATION_STATES VALUES
  (1, 'EN', 3, 'Physical Status', 1, 'Open'), (2, 'EN', 3, 'Physical Status', 1, 'Close'),
  (3, 'EN', 3, 'Armed Status', 2, 'Armed'), (4, 'EN', 3, 'Armed Status', 2, 'Not Armed'),
  (5, 'EN', 3, 'Relay Status', 3, 'Relay On'), (6, 'EN', 3, 'Relay Status', 3, 'Relay Off'),
  (7, 'EN', 3, 'Relay Status', 3, 'Relay Always Open'), (8, 'EN', 3, 'Relay Status', 3, 'Relay Always Closed'),
  (9, 'EN', 3, 'Alarm Status', 4, 'New Alarm Forced'), (10, 'EN', 3, 'Alarm Status', 4, 'New Alarm Left Open Too Long'),
  (11, 'EN', 3, 'Alarm Status', 4, 'Acknowledge'), (12, 'EN', 3, 'Alarm Status', 4, 'Confirmed');
