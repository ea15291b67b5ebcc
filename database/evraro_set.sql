-- Setting database (catalog evraro_set): print terms and screen layouts, shared by all companies.
-- Plain T-SQL for SQL Server; the stand-in in stubs/SqlServer loads it into SQLite when it starts.

-- Numbered text lines per screen or print (FILE_NAME 'SALES', 'SL_CHALLAN'), read by
-- EltaNex.Co_Set_Field in LINE_NO order.
CREATE TABLE STP_FUNCTION (
  FILE_NAME varchar(100) NOT NULL, LINE_NO int NOT NULL, NOTE1 varchar(250),
  PRIMARY KEY (FILE_NAME, LINE_NO)
);

-- One row per field or grid column of a screen: the rows that EltaNex.Ed_Txt / Ed_Grd_Col and
-- BLogic_Com_Function's Enable_Disable_* / Set_DataGridView_Column_Enable_Disable apply.
-- YES_NO 'N' hides the field; SMRY_DTL 1 with STOP_TAB 1 takes it out of the tab order;
-- COL_LEFTRIGHT 'R' aligns a grid column right.
CREATE TABLE STP_SETTING (
  FILE_NAME varchar(100) NOT NULL, COL_NAME varchar(100) NOT NULL, DISPNAME varchar(100),
  YES_NO varchar(10), SMRY_DTL int, STOP_TAB int, DISP_WIDTH int, DISP_IDX int,
  COL_LEFTRIGHT varchar(10),
  PRIMARY KEY (FILE_NAME, COL_NAME)
);

-- The print-term lines that Co_Set_Field reads when a company is chosen, blank until a user fills them.
INSERT INTO STP_FUNCTION (FILE_NAME, LINE_NO, NOTE1) VALUES
  ('SALES', 1, ''), ('SALES', 2, ''), ('SALES', 3, ''), ('SALES', 4, ''), ('SALES', 5, ''), ('SALES', 6, ''),
  ('SALES', 7, ''), ('SALES', 11, ''), ('SALES', 12, ''), ('SALES', 13, ''), ('SALES', 14, ''),
  ('SL_CHALLAN', 1, ''), ('SL_CHALLAN', 2, ''), ('SL_CHALLAN', 3, '');
