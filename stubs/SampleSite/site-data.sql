-- Sample site (stands in for the host's configuration): one site, one operator, two maps with their
-- doors, inputs, outputs, controller, camera and action, and the symbols placed on the maps.
-- Inserted after 001_CollectionBase/src/Database/Site.sql; setup.sh adds the PC row of this machine.

-- the site; its messaging group io_1 is managed by PC 1
INSERT INTO SOC (ID, Name, ManagedBy) VALUES (1, 'Main site', 1);

-- operator 5: level 1, which may use every screen, read-write on site 1
INSERT INTO AUTLVL (ID, Name, AllScreen) VALUES (1, 'Operators', 1);
INSERT INTO AUTSCN (Authlvl, Menu, Mode) VALUES (1, '24', 1);
INSERT INTO "USER" (ID, "Level") VALUES (5, 1);
INSERT INTO USERSOC (USER_ID, SOC_ID, Mode) VALUES (5, 1, 1);

-- maps: pictures under Media/Maps, diagrams <ID>.edd beside them (made by MakeSite)
INSERT INTO Map (ID, Name, File, SOC, "Default", Diagram_Magnification, Overview_Top, Overview_Left, Overview_Width, Overview_Height)
  VALUES (1, 'Ground floor', 'ground.png', 1, 1, 100, 5, 5, 800, 600),
         (2, 'First floor', 'first.png', 1, 0, 100, 5, 5, 800, 600);

INSERT INTO Controller (ID, Name, SOC, ID_NET, Address, Active, PollingOK) VALUES (1, 'Controller 1', 1, 1, 1, 1, 1);
INSERT INTO Network (ID, Name, SOC) VALUES (1, 'Network 1', 1);
INSERT INTO Input (ID, Name, SOC, Num, Controller, Actual_mode, Instruction) VALUES
  (1, 'Front door contact', 1, 1, 1, 1, 'Check the front door'),
  (2, 'Back door contact', 1, 2, 1, 1, 'Check the back door'),
  (3, 'PIR hall', 1, 3, 1, 1, 'Send the guard to the hall'),
  (4, 'Window office', 1, 4, 1, 1, 'Close the office window');
INSERT INTO Output (ID, Name, SOC, Num, Controller) VALUES
  (1, 'Front door lock', 1, 1, 1),
  (2, 'Back door lock', 1, 2, 1),
  (3, 'Siren', 1, 3, 1);
INSERT INTO Reader (ID, Name, SOC, Num, Controller, DOOR_Contact, Adr_Relay1) VALUES
  (1, 'Front door', 1, 1, 1, 1, 1),
  (2, 'Back door', 1, 2, 1, 2, 2);
INSERT INTO Camera (ID, Name, SOC) VALUES (1, 'Hall camera', 1);
INSERT INTO Action (ID, Name, SOC, Type, Des1, Des2, Des4) VALUES (1, 'Lights on', 1, 1, '', '', '');
INSERT INTO Process (ID, Name, SOC) VALUES (1, 'Lock down', 1);

-- every input armed all day, every day
INSERT INTO DLYPRG (ID, Start1, End1) VALUES (1, '00:00:00', '23:59:59');
INSERT INTO WP (ID, DLP1, DLP2, DLP3, DLP4, DLP5, DLP6, DLP7, DLP8) VALUES (1, 1, 1, 1, 1, 1, 1, 1, 1);
INSERT INTO ehp (ID, active) VALUES (1, 1);
INSERT INTO Alarm (Input, WP, ehp, Instr_DSP) VALUES (1, 1, 1, ''), (2, 1, 1, ''), (3, 1, 1, ''), (4, 1, 1, '');

-- palette symbols (Symbol_Type_ID: 2 free, 3 door, 4 input, 5 output, 6 controller, 7 camera, 10 map);
-- a door, input or output is placed as its <Name>_CLOSE symbol, and <Name>_OPEN shows over it when open
INSERT INTO SYMBOL_PROPERTY (Symbol_Tag_ID, Name, Open_Close_Type, Palette_Name, SOC, Symbol_Type_ID) VALUES
  (1, 'Door', 'N', 'Doors', 1, 3),
  (2, 'Input', 'N', 'Inputs', 1, 4),
  (3, 'Output', 'N', 'Outputs', 1, 5),
  (4, 'Controller', 'N', 'Controllers', 1, 6),
  (5, 'Camera', 'N', 'Cameras', 1, 7),
  (6, 'Action', 'N', 'Attachments', 1, 2),
  (7, 'MapLink', 'N', 'Maps', 1, 10);

-- symbols placed on the maps; MakeSite draws a node for each row, named Symbol_Positioned_Name and
-- tagged with Symbol_Position_Tag_ID (the components' names come from their tables); rows are numbered from
-- 101, so that no row's ID is a palette symbol's Symbol_Tag_ID (the designer takes a dropped symbol,
-- whose Tag is its Symbol_Tag_ID, for the positioned symbol of that row)
INSERT INTO SYMBOL_POSITION_PROPERTY (Symbol_Position_Tag_ID, Symbol_Tag_ID, Component_ID, Is_Display_Always,
    Zoom_Level_From, Zoom_Level_To, Execute_Type, Executed_Obj_ID, Map_ID, SOC, Symbol_Positioned_Name) VALUES
  (101, 1, 1, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 1, 1, 'Door_CLOSE(#101)'),
  (102, 1, 2, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 1, 1, 'Door_CLOSE(#102)'),
  (103, 2, 3, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 1, 1, 'Input_CLOSE(#103)'),
  (104, 2, 4, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 1, 1, 'Input_CLOSE(#104)'),
  (105, 3, 3, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 1, 1, 'Output_CLOSE(#105)'),
  (106, 4, 1, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 1, 1, 'Controller(#106)'),
  (107, 5, 1, 1, 0, 2000, 'CAMERA', 1, 1, 1, 'Camera(#107)'),
  (108, 6, 0, 1, 0, 2000, 'ACTION', 1, 1, 1, 'Action(#108)'),
  (109, 7, 2, 1, 0, 2000, 'MAP', 2, 1, 1, 'MapLink(#109)'),
  (110, 2, 4, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 2, 1, 'Input_CLOSE(#110)'),
  (112, 6, 0, 1, 0, 2000, 'PROCESS', 1, 1, 1, 'Action(#112)');

-- operators 16 and 17 (same rights as 5) with a view saved at their last exit: 16 last used the
-- default map at 150 % with the inputs layer hidden; 17 last used the first floor at 150 %
INSERT INTO "USER" (ID, "Level") VALUES (16, 1), (17, 1);
INSERT INTO USERSOC (USER_ID, SOC_ID, Mode) VALUES (16, 1, 1), (17, 1, 1);
INSERT INTO USERS_PROFILE (User_ID, Is_Networks_Layer_Visible, Is_Controllers_Layer_Visible, Is_Doors_Layer_Visible,
    Is_Inputs_Layer_Visible, Is_Outputs_Layer_Visible, Is_Cameras_Layer_Visible, Diagram_Magnification,
    Overview_Top, Overview_Left, Overview_Width, Overview_Height, Last_Recently_Inused_Map_ID) VALUES
  (16, 0, 0, 1, 0, 1, 1, 150, 5, 5, 800, 600, 1),
  (17, 0, 0, 1, 1, 1, 1, 150, 5, 5, 800, 600, 2);

-- a camera on the first floor drawn only between 50 % and 200 %
INSERT INTO SYMBOL_POSITION_PROPERTY (Symbol_Position_Tag_ID, Symbol_Tag_ID, Component_ID, Is_Display_Always,
    Zoom_Level_From, Zoom_Level_To, Execute_Type, Executed_Obj_ID, Map_ID, SOC, Symbol_Positioned_Name) VALUES
  (111, 5, 1, 0, 50, 200, 'CAMERA', 1, 2, 1, 'Camera(#111)');

-- the map designer (003): the networks map's controller symbol
INSERT INTO SYMBOL_PROPERTY (Symbol_Tag_ID, Name, Open_Close_Type, Palette_Name, SOC, Symbol_Type_ID) VALUES
  (251, 'GreenController', 'N', 'Controllers', 1, 6);

-- the actions gate (screen 24 = the alarm monitor): operator 21's level has no AllScreen but screen 24
-- read-write, operator 22's level another screen only; operator 23 (level 1) has site 1 read-only (Mode 2)
INSERT INTO AUTLVL (ID, Name, AllScreen) VALUES (21, 'Alarm monitor', 0), (22, 'Other screens', 0);
INSERT INTO AUTSCN (Authlvl, Menu, Mode) VALUES (21, '24', 1), (22, '25', 1);
INSERT INTO "USER" (ID, "Level") VALUES (21, 21), (22, 22), (23, 1);
INSERT INTO USERSOC (USER_ID, SOC_ID, Mode) VALUES (21, 1, 1), (22, 1, 1), (23, 1, 2);

-- a second symbol of the input "Window office" on the first floor (the search lists it as "Window office(#)")
INSERT INTO SYMBOL_POSITION_PROPERTY (Symbol_Position_Tag_ID, Symbol_Tag_ID, Component_ID, Is_Display_Always,
    Zoom_Level_From, Zoom_Level_To, Execute_Type, Executed_Obj_ID, Map_ID, SOC, Symbol_Positioned_Name) VALUES
  (131, 2, 4, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 2, 1, 'Input_CLOSE(#131)');

-- the alarm monitor (001): operator 6 watches two sites
INSERT INTO SOC (ID, Name, ManagedBy) VALUES (2, 'Second site', 1);
INSERT INTO "USER" (ID, "Level") VALUES (6, 1);
INSERT INTO USERSOC (USER_ID, SOC_ID, Mode) VALUES (6, 1, 1), (6, 2, 1);
-- the daily program's unused windows are empty ones (00:00 to 00:00), as the armed check reads all four
UPDATE DLYPRG SET Start2 = '00:00:00', End2 = '00:00:00', Start3 = '00:00:00', End3 = '00:00:00', Start4 = '00:00:00', End4 = '00:00:00';

-- an inputs group (symbol type 9) of the PIR hall and the office window, placed on the ground floor
INSERT INTO IGRP (ID, Name, SOC) VALUES (1, 'Hall sensors', 1);
INSERT INTO Join_Input (IGRP, ID_Input) VALUES (1, 3), (1, 4);
INSERT INTO SYMBOL_PROPERTY (Symbol_Tag_ID, Name, Open_Close_Type, Palette_Name, SOC, Symbol_Type_ID) VALUES
  (8, 'InputsGroup', 'N', 'InputsGroup', 1, 9);
INSERT INTO SYMBOL_POSITION_PROPERTY (Symbol_Position_Tag_ID, Symbol_Tag_ID, Component_ID, Is_Display_Always,
    Zoom_Level_From, Zoom_Level_To, Execute_Type, Executed_Obj_ID, Map_ID, SOC, Symbol_Positioned_Name) VALUES
  (132, 8, 1, 1, 0, 2000, 'OPEN_PROPERTIES', 0, 1, 1, 'InputsGroup(#132)');

-- multi-site (MultiSite=1): site 3 is managed by PC 2, whose messaging group is its name server2;
-- operator 7 watches sites 1 (managed by this machine, PC 1) and 3
INSERT INTO SOC (ID, Name, ManagedBy) VALUES (3, 'Third site', 2);
INSERT INTO PC (ID, PC_Name, SOC) VALUES (2, 'server2', 3);
INSERT INTO "USER" (ID, "Level") VALUES (7, 1);
INSERT INTO USERSOC (USER_ID, SOC_ID, Mode) VALUES (7, 1, 1), (7, 3, 1);

-- the map designer (003) reads a date with each placed symbol
UPDATE SYMBOL_POSITION_PROPERTY SET Diagram_Update_Date_Time = '2024-12-15 10:30:00' WHERE Diagram_Update_Date_Time IS NULL;
