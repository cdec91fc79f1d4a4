-- Company database: settings, e-invoice documents and the procedures of e-invoice validation.
USE BpData;

CREATE TABLE Environ (
  EnvName VARCHAR(100) NOT NULL PRIMARY KEY,
  EnvValue VARCHAR(255) NULL
);
-- AppFepaValidate: validation enabled (1). Timeouts of the exchange calls, in minutes.
INSERT INTO Environ (EnvName, EnvValue) VALUES
  ('AppFepaValidate', '1'),
  ('AppFepaOpenTimeout', '1'),
  ('AppFepaCloseTimeout', '1'),
  ('AppFepaSendTimeout', '2'),
  ('AppFepaReceiveTimeout', '2');

-- One row per e-invoice: its file name, its XML, the courtesy copy's report (RptID) and the
-- outcome of the last validation.
CREATE TABLE FepaDoc (
  DocUniq INT AUTO_INCREMENT PRIMARY KEY,
  DocFileName VARCHAR(255),
  DocFileXML LONGTEXT,
  RptID VARCHAR(50) NULL,
  ValidSession INT NULL,
  ValidResult LONGTEXT NULL,
  ValidNotify TINYINT NULL,
  ValidDate DATETIME NULL
);

DELIMITER //

-- The value of one setting.
CREATE PROCEDURE uspEnvironRead(IN pName VARCHAR(100))
BEGIN
  SELECT EnvValue FROM Environ WHERE EnvName = pName;
END //

-- The listed documents (DocUniq values separated by ';' or ','), in DocUniq order.
CREATE PROCEDURE uspFepaXML_validate(IN pList LONGTEXT)
BEGIN
  SELECT DocUniq, DocFileName, DocFileXML FROM FepaDoc
  WHERE FIND_IN_SET(DocUniq, REPLACE(REPLACE(pList, ' ', ''), ';', ',')) > 0
  ORDER BY DocUniq;
END //

-- Stores the outcome of a validation for each listed document. pErrors is -1, -2 or -3 (that code
-- for all), or the rejected ones as "DocUniq" Chr(5) "message" rows separated by Chr(6): those get
-- their message, the others "" (passed).
CREATE PROCEDURE uspFepaXML_validated(IN pSession INT, IN pList LONGTEXT, IN pErrors LONGTEXT, IN pNotify TINYINT)
BEGIN
  DECLARE sErrors LONGTEXT DEFAULT CONCAT(CHAR(6 USING utf8mb4), IFNULL(pErrors, ''));
  UPDATE FepaDoc SET
    ValidSession = pSession, ValidNotify = pNotify, ValidDate = NOW(),
    ValidResult = CASE
      WHEN pErrors IN ('-1', '-2', '-3') THEN pErrors
      WHEN LOCATE(CONCAT(CHAR(6 USING utf8mb4), DocUniq, CHAR(5 USING utf8mb4)), sErrors) = 0 THEN ''
      ELSE SUBSTRING_INDEX(SUBSTRING(sErrors,
        LOCATE(CONCAT(CHAR(6 USING utf8mb4), DocUniq, CHAR(5 USING utf8mb4)), sErrors)
        + CHAR_LENGTH(DocUniq) + 2), CHAR(6 USING utf8mb4), 1)
    END
  WHERE FIND_IN_SET(DocUniq, REPLACE(REPLACE(pList, ' ', ''), ';', ',')) > 0;
END //

DELIMITER ;
