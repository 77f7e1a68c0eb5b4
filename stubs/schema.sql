-- A stand-in for the host program's database: the one table of named values that the plug-in reads.
CREATE DATABASE IF NOT EXISTS intrasell_daten_2;
CREATE TABLE IF NOT EXISTS intrasell_daten_2.vars (name VARCHAR(100) PRIMARY KEY, value TEXT);
