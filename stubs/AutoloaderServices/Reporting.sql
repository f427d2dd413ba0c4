-- The reporting database the stand-in gives a client (Reporting.db3): the report layouts the client lists and prints
-- (106 GetAllActiveReports, GetActiveReport), their client associations (UpdateReportAssociationSetting) and the
-- database's version (the Autoloader's and 106's GetCurrentDBVersion).
CREATE TABLE Reports (ReportID TEXT PRIMARY KEY, Name TEXT, Description TEXT, XMLDefinition TEXT, RecordSetPattern TEXT,
    MultipleQuoteReport INTEGER, ManufacturerOnly INTEGER NOT NULL DEFAULT 0, SubReport INTEGER NOT NULL DEFAULT 0,
    ReportOptionsXml TEXT, HasClientAssociations INTEGER, LayoutType INTEGER, ScriptReference_Standard TEXT,
    ScriptReference_Custom TEXT, CanSign INTEGER, Security TEXT);
CREATE TABLE DatabaseVersion (CurrentVersion INTEGER);
-- The quote report (133's Quote.rpx, read into XMLDefinition by the stand-in): for one quote, dealers and manufacturers,
-- laid out for the report engine's version 9, over the quote XML of the invoice creator (087).
INSERT INTO Reports (ReportID, Name, Description, RecordSetPattern, MultipleQuoteReport, ManufacturerOnly, SubReport, LayoutType)
    VALUES ('5d2f8c1e-7a43-4b9e-8f06-2c1d3e4a5b6f', 'Quote', 'The quote: its number, client, lines and total',
    '/Order/LineItemMasters/LineItemMaster/LineItems/LineItem', 0, 3, 0, 1);
