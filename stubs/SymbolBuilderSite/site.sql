-- Rows of the symbol builder's sample site, after 001's Database/Site.sql (start.sh).
-- The palette symbols of SampleSite.vb: open/close pairs share one Name, tags below 10000 are system symbols.
INSERT INTO SYMBOL_PROPERTY VALUES
  (1, 'Door1', '', 1, 'O', '01/01/2024 00:00:00', 'Doors', 1, 3, 1),
  (2, 'Door1', '', 1, 'C', '01/01/2024 00:00:00', 'Doors', 1, 3, 1),
  (3, 'Input1', '', 2, 'O', '01/01/2024 00:00:00', 'Inputs', 1, 4, 1),
  (4, 'Input1', '', 2, 'C', '01/01/2024 00:00:00', 'Inputs', 1, 4, 1),
  (5, 'Output1', '', 3, 'O', '01/01/2024 00:00:00', 'Outputs', 1, 5, 1),
  (6, 'Output1', '', 3, 'C', '01/01/2024 00:00:00', 'Outputs', 1, 5, 1),
  (10000, 'Lamp', '', 0, 'N', '01/01/2024 00:00:00', 'Lamps', 1, 2, 0);
-- A "1" in StateN_Animation_ID: the group shows state N (COMPONENT_ANIMATION_STATES.ID in Param);
-- a state the group lacks is 0 before a state it has (the builder counts the columns), NULL after.
INSERT INTO ANIMATION_GROUPS VALUES
  (1, 'Doors', 3, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1),
  (2, 'Inputs', 4, 1, 1, 1, 1, 1, 0, 0, 0, 0, 1, 1, 1, 1),
  (3, 'Outputs', 5, 1, 1, 1, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
