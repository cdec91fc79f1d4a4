-- System database (the file App.SystemVDB names): the module catalogue that frmSwConfig lists.
-- SQLite dialect; the start and test scripts make the file with: sqlite3 <file> < db/system.sql
DROP TABLE IF EXISTS AppModule;
CREATE TABLE AppModule (
  ModuleID   VARCHAR(10) NOT NULL PRIMARY KEY,
  ModuleDes  VARCHAR(100) NOT NULL,
  ModuleHide INTEGER NULL,
  SortID     INTEGER NOT NULL,
  BitID      INTEGER NOT NULL
);
INSERT INTO AppModule (ModuleID, ModuleDes, ModuleHide, SortID, BitID) VALUES
  ('BB', 'Base anagrafiche',                     0,    10,  2),
  ('BX', 'Base estesa e tabelle',                0,    20,  3),
  ('FE', 'Servizi fatturazione elettronica',     0,    15, 95),
  ('VV', 'Vendite',                              0,    30,  4),
  ('V3', 'Vendite: offerte e ordini clienti',    0,    40,  5),
  ('V4', 'Vendite: DDT e fatturazione',          NULL, 50,  6),
  ('AA', 'Acquisti',                             0,    60,  7),
  ('A2', 'Acquisti: ordini fornitori',           0,    70,  8),
  ('A3', 'Acquisti: ricevimento merci',          0,    80,  9),
  ('MM', 'Magazzino',                            0,    90, 10),
  ('CG', 'Contabilità generale',                 0,   100, 11),
  ('C1', 'Contabilità: IVA e registri',          0,   110, 12),
  ('PR', 'Produzione e distinta base',           0,    25, 20),
  ('CS', 'Cespiti',                              0,   120, 51),
  ('XD', 'Diagnostica interna',                  1,     5, 30);
