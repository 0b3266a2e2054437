-- Tables that GnrIfo reads, for the SQL Server stand-in's SQLite database.
-- FchDoc is written as yyyyMMdd: a DATETIME column keeps it as a number, which compares with the
-- queries' 'yyyyMMdd' literals as SQL Server's datetime does.
CREATE TABLE GE_EncCDV (IdDoc VARCHAR(33), Suc VARCHAR(5), FchDoc DATETIME, PerCtb VARCHAR(6), Tot DECIMAL(18,2));
CREATE TABLE GE_EncCDM (IdDoc VARCHAR(33), Suc VARCHAR(5), FchDoc DATETIME, PerCtb VARCHAR(6), Tot DECIMAL(18,2));
CREATE TABLE GE_EncCFA (IdDoc VARCHAR(33), Suc VARCHAR(5), FchDoc DATETIME, PerCtb VARCHAR(6), Tot DECIMAL(18,2));
CREATE TABLE GE_EncCFM (IdDoc VARCHAR(33), Suc VARCHAR(5), FchDoc DATETIME, PerCtb VARCHAR(6), Tot DECIMAL(18,2));
CREATE TABLE GE_EncCNC (IdDoc VARCHAR(33), Suc VARCHAR(5), FchDoc DATETIME, PerCtb VARCHAR(6), Tot DECIMAL(18,2));
CREATE TABLE GE_EncCND (IdDoc VARCHAR(33), Suc VARCHAR(5), FchDoc DATETIME, PerCtb VARCHAR(6), Tot DECIMAL(18,2));
CREATE TABLE GE_AsoDoc (IdDocScsr VARCHAR(33), IdDocAnsr VARCHAR(33));
CREATE TABLE GE_ImtXDoc (IdDoc VARCHAR(33), Imp VARCHAR(10), Mto DECIMAL(18,2));
CREATE TABLE GE_Imprf (Imp VARCHAR(10), Dsc VARCHAR(40), Tas DECIMAL(5,2), Ord INT, Act BIT);
