-- Rows of the sample site's Param.mdb, after 001's Database/Param.sql (start.sh): the symbol
-- builder's captions and the door animation states (AnimationStatusID 1 physical, 2 armed,
-- 3 relay, 4 alarm).
INSERT INTO Multilang VALUES
  ('DOORS_ANIMATION', 'EN', 'frmSymbolBuilder', 'Door animation'),
  ('INPUTS_ANIMATION', 'EN', 'frmSymbolBuilder', 'Input animation'),
  ('OUTPUTS_ANIMATION', 'EN', 'frmSymbolBuilder', 'Output animation'),
  ('RENAME_SYMBOL_TITLE', 'EN', 'frmSymbolBuilder', 'Rename symbol'),
  ('INSERT_ANOTHER_NAME', 'EN', 'frmSymbolBuilder', 'This name is in use: insert another name'),
  ('PHYSICAL_STATUS', 'EN', 'frmSymbolBuilder', 'Physical'),
  ('ARMED_STATUS', 'EN', 'frmSymbolBuilder', 'Armed'),
  ('RELAY_STATUS', 'EN', 'frmSymbolBuilder', 'Relay'),
  ('ALARM_STATUS', 'EN', 'frmSymbolBuilder', 'Alarm');
INSERT INTO COMPONENT_ANIMATION_STATES VALUES
  (1, 'EN', 3, 'Physical', 1, 'Open'), (2, 'EN', 3, 'Physical', 1, 'Close'),
  (3, 'EN', 3, 'Armed', 2, 'Armed'), (4, 'EN', 3, 'Armed', 2, 'Not armed'),
  (5, 'EN', 3, 'Relay', 3, 'Relay on'), (6, 'EN', 3, 'Relay', 3, 'Relay off'),
  (7, 'EN', 3, 'Relay', 3, 'Relay always open'), (8, 'EN', 3, 'Relay', 3, 'Relay always closed'),
  (9, 'EN', 3, 'Alarm', 4, 'Forced'), (10, 'EN', 3, 'Alarm', 4, 'Left open too long'),
  (11, 'EN', 3, 'Alarm', 4, 'Acknowledged'), (12, 'EN', 3, 'Alarm', 4, 'Confirmed');
