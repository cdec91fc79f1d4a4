-- Master database: the stored licence code (empty until one is applied).
USE BpDataMaster;

CREATE TABLE sys_setup_id (
  SetupID VARCHAR(255)
);
