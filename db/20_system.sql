-- System database: the stored software configuration, one row whose CnfValue is the hexadecimal
-- text (two uppercase digits a character) of "<97 module bits>|<sessions>".
USE BpDataSystem;

CREATE TABLE sys_db_cnf (
  CnfDate VARCHAR(10),
  CnfValue LONGTEXT
);
-- Bits 1, 50 and 97 on, 5 sessions. Bit 95 (e-invoice services) stays off.
INSERT INTO sys_db_cnf (CnfDate, CnfValue) VALUES (DATE_FORMAT(NOW(), '%d/%m/%Y'),
  HEX(CONCAT('1', REPEAT('0', 48), '1', REPEAT('0', 46), '1', '|5')));
