-- Sample account database for the SQL Server stand-in (account set 001, year 2005):
-- only the tables and columns that the tool uses. Periods 1 and 2 are closed, 3 is the first
-- open one. In period 3, type 记 is numbered 1-4 without a gap, type 收 1, 2, 4, 5 with a gap.
CREATE TABLE Dsign (csign TEXT, cText TEXT, isignseq INTEGER);
INSERT INTO Dsign VALUES ('收', '收款凭证', 2), ('记', '记账凭证', 1), ('付', '付款凭证', 3);
CREATE TABLE gl_mend (iperiod INTEGER, bflag INTEGER);
INSERT INTO gl_mend VALUES (1, 1), (2, 1), (3, 0), (4, 0), (5, 0);
CREATE TABLE gl_accvouch (ino_id INTEGER, csign TEXT, iperiod INTEGER);
INSERT INTO gl_accvouch VALUES (1, '记', 2), (2, '记', 2), (3, '记', 2),
  (1, '记', 3), (1, '记', 3), (2, '记', 3), (2, '记', 3), (3, '记', 3), (3, '记', 3), (4, '记', 3), (4, '记', 3),
  (1, '收', 3), (1, '收', 3), (2, '收', 3), (2, '收', 3), (4, '收', 3), (4, '收', 3), (5, '收', 3), (5, '收', 3);
