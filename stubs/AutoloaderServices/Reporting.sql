-- The reporting database the stand-in gives a client (Reporting.db3): the report layouts the client lists and prints
-- (106 GetAllActiveReports, GetActiveReport), their client associations (UpdateReportAssociationSetting) and the
-- database's version (the Autoloader's and 106's GetCurrentDBVersion).
CREATE TABLE Reports (ReportID TEXT PRIMARY KEY, Name TEXT, Description TEXT, XMLDefinition TEXT, RecordSetPattern TEXT,
    MultipleQuoteReport INTEGER, ManufacturerOnly INTEGER NOT NULL DEFAULT 0, SubReport INTEGER NOT NULL DEFAULT 0,
    ReportOptionsXml TEXT, HasClientAssociations INTEGER, LayoutType INTEGER, ScriptReference_Standard TEXT,
    ScriptReference_Custom TEXT, CanSign INTEGER, Security TEXT);
CREATE TABLE DatabaseVersion (CurrentVersion INTEGER);
