-- A few captions of the alarm monitor in English (Param.mdb, inserted after
-- 001_CollectionBase/src/Database/Param.sql); captions with no row stay empty.
INSERT INTO Multilang (Field, Lang, Screen, Caption) VALUES
  ('lblVersion', 'EN', 'frmAbout', 'Version'),
  ('START_OF_ALARM', 'EN', 'frmLOG', 'Start of alarm'),
  ('InputDelayed1', 'EN', 'All', 'Delayed'),
  ('IOArmed2', 'EN', 'All', 'Armed'),
  ('NOT_ARMED', 'EN', 'frmLOG', 'Not armed'),
  ('COMM_OK', 'EN', 'frmLOG', 'OK'),
  ('COMM_ERROR', 'EN', 'frmLOG', 'Communication error'),
  ('NOT_ACTIVE', 'EN', 'frmLOG', 'Not active'),
  ('UNALLOCATED_SYMBOL', 'EN', 'frmLOG', 'Unallocated'),
  ('ConnectionFailed', 'EN', 'All', 'Connection failed'),
  ('ActiveAlarmsConnectionFailed', 'EN', 'frmLOG', 'The host does not answer. OK: ask it again; Cancel: close Active Alarms.');

-- the operator's commands: menu items, the confirmation messages, the free symbol's item
INSERT INTO Multilang (Field, Lang, Screen, Caption) VALUES
  ('ComACK', 'EN', 'frmLOG', 'Acknowledge'),
  ('ComCON', 'EN', 'frmLOG', 'Confirm'),
  ('ID_ActivateInput', 'EN', 'frmLOG', 'Return input to normal'),
  ('ID_DeactivateInput', 'EN', 'frmLOG', 'Deactivate input'),
  ('ID_RelayNormal', 'EN', 'frmLOG', 'Return relay to normal'),
  ('ID_RelayConstantON', 'EN', 'frmLOG', 'Activate relay continuously'),
  ('ID_RelayConstantOFF', 'EN', 'frmLOG', 'Deactivate relay continuously'),
  ('biActivateRelayFor4Seconds', 'EN', 'frmLOG', 'Activate relay for 4 seconds'),
  ('ID_OpenInput', 'EN', 'frmLOG', 'Open input properties'),
  ('ID_OpenOutput', 'EN', 'frmLOG', 'Open relay properties'),
  ('ID_OpenMap', 'EN', 'frmLOG', 'Open map properties'),
  ('miOpenInputsGroupProperties', 'EN', 'frmLOG', 'Open inputs group properties'),
  ('biOpenReaderProperties', 'EN', 'frmLOG', 'Open reader properties'),
  ('biOpenControllerProperties', 'EN', 'frmLOG', 'Open controller properties'),
  ('biOpenCameraProperties', 'EN', 'frmLOG', 'Open camera properties'),
  ('biOpenNetworkProperties', 'EN', 'frmLOG', 'Open network properties'),
  ('miActivateCamera', 'EN', 'frmLOG', 'Activate camera'),
  ('miOpenMap', 'EN', 'frmLOG', 'Open map'),
  ('ID_Action', 'EN', 'frmLOG', 'Action'),
  ('PROCESS', 'EN', 'frmLOG', 'Process'),
  ('CAMERA', 'EN', 'frmLOG', 'Camera'),
  ('OPEN_MAP', 'EN', 'frmLOG', 'Open map'),
  ('CONFIRM_ALL_MSG', 'EN', 'frmLOG', 'Confirm all alarms?'),
  ('ALARMS_CONFIRMATION', 'EN', 'frmLOG', 'Alarms confirmation'),
  ('CannotConfirm', 'EN', 'All', 'The input is still in alarm: it cannot be confirmed.'),
  ('CannotConfirm2', 'EN', 'All', 'The input is still in alarm. Confirm anyway?');

-- the layer list and the search types (layer names)
INSERT INTO Multilang (Field, Lang, Screen, Caption) VALUES
  ('Doors', 'EN', 'frmLOG', 'Doors'),
  ('Inputs', 'EN', 'frmLOG', 'Inputs'),
  ('Outputs', 'EN', 'frmLOG', 'Outputs'),
  ('Cameras', 'EN', 'frmLOG', 'Cameras'),
  ('optInputsGroup', 'EN', 'frmPosition', 'Inputs groups'),
  ('frmMap', 'EN', 'frmMap', 'Maps'),
  ('pbiActions', 'EN', 'frmLOG', 'Actions'),
  ('rptChoice_Process', 'EN', 'All', 'Processes'),
  ('isAll', 'EN', 'All', 'All');
