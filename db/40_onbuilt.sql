-- Courtesy copy and attachments of a built e-invoice (BpEngine4.FE_XmlOnBuilt).
-- FepaDoc (with RptID) comes from 10_company.sql.

USE BpDataSystem;

CREATE TABLE IF NOT EXISTS SystemReports (
  RptID VARCHAR(50) NOT NULL PRIMARY KEY,
  RptName VARCHAR(255) NOT NULL,
  RptSource LONGTEXT NULL,
  RptScript LONGTEXT NULL
);

-- The report layout of the C1Report stand-in: (0) is the document, (Session) the session and
-- [@1] is filled from the script's @1 line.
REPLACE INTO SystemReports (RptID, RptName, RptSource, RptScript) VALUES ('FE_CORTESIA', 'CopiaCortesia',
'<Reports>
  <Report Name="CopiaCortesia">
    <DataSource RecordSource="Select [@1] As Titolo, DocUniq, DocFileName, (Session) As Sessione From [BpData].dbo.[FepaDoc] Where DocUniq = (0)" />
    <Field Name="Titolo" Text="Titolo" />
    <Field Name="Documento" Text="DocUniq" />
    <Field Name="File" Text="DocFileName" />
    <Field Name="Sessione" Text="Sessione" />
  </Report>
</Reports>',
'@1 = "Copia di cortesia della fattura elettronica"');

USE BpData;

CREATE TABLE IF NOT EXISTS Attach (
  AttachID INT AUTO_INCREMENT PRIMARY KEY,
  DocUniq INT NOT NULL,
  FileName VARCHAR(255) NOT NULL,
  AttachDes VARCHAR(255) NULL,
  ItemBytes LONGBLOB NULL
);

CREATE TABLE IF NOT EXISTS FepaDocAth (
  DocUniq INT NOT NULL,
  Nr INT NOT NULL,
  FileName VARCHAR(255) NULL,
  Description VARCHAR(255) NULL,
  Content LONGTEXT NULL,
  PRIMARY KEY (DocUniq, Nr)
);

CREATE OR REPLACE PROCEDURE uspFepaDoc_xml_OnBuilt(IN piMode INT, IN piDocUniq INT)
  SELECT d.RptID, r.RptName,
         (SELECT GROUP_CONCAT(a.AttachID ORDER BY a.AttachID SEPARATOR ',') FROM Attach a WHERE a.DocUniq = d.DocUniq) AS AttachIDs
  FROM FepaDoc d LEFT JOIN BpDataSystem.SystemReports r ON r.RptID = d.RptID
  WHERE d.DocUniq = piDocUniq;

-- Building a document again replaces its rows.
CREATE OR REPLACE PROCEDURE uspFepaDocAth_insert(IN piDocUniq INT, IN piNr INT, IN psFileName VARCHAR(255), IN psDescription VARCHAR(255), IN psContent LONGTEXT)
  REPLACE INTO FepaDocAth (DocUniq, Nr, FileName, Description, Content) VALUES (piDocUniq, piNr, psFileName, psDescription, psContent);

CREATE OR REPLACE PROCEDURE uspFepaDoc_xml(IN piMode INT, IN piDocUniq INT)
  SELECT DocFileXML FROM FepaDoc WHERE DocUniq = piDocUniq;

CREATE OR REPLACE PROCEDURE uspFepaDoc_xml_save(IN piDocUniq INT, IN psXml LONGTEXT)
  UPDATE FepaDoc SET DocFileXML = psXml WHERE DocUniq = piDocUniq;
