-- Stand-in for the host: the host's own tables and seed rows (not the host's real schema).
PRAGMA journal_mode = WAL;
CREATE TABLE Users (ID INT NOT NULL PRIMARY KEY, UserName NVARCHAR(50) NOT NULL UNIQUE, IsAdmin BIT NOT NULL, LanguageCode NVARCHAR(5));
CREATE TABLE Roles (ID INT NOT NULL PRIMARY KEY, Description NVARCHAR(100));
CREATE TABLE UserRoles (UserID INT NOT NULL, RoleID INT NOT NULL, PRIMARY KEY (UserID, RoleID));
CREATE TABLE Languages (Code NVARCHAR(5) NOT NULL PRIMARY KEY, Description NVARCHAR(50), NativeDescription NVARCHAR(50));
CREATE TABLE Terms (ID INT NOT NULL, LanguageCode NVARCHAR(5) NOT NULL, Text NVARCHAR(255), PRIMARY KEY (ID, LanguageCode));
CREATE TABLE Settings (SettingType INT NOT NULL, Name NVARCHAR(100) NOT NULL, Value NTEXT, PRIMARY KEY (SettingType, Name));
CREATE TABLE ErrorLog (Url NVARCHAR(255), Message NTEXT, Created DATETIME);
CREATE TABLE DDtests (TableName NVARCHAR(50) NOT NULL, FieldName NVARCHAR(50) NOT NULL, DatabaseChar NVARCHAR(10) NOT NULL, Description NVARCHAR(100), TermID INT);
CREATE TABLE ExactLicense (CustomerID NVARCHAR(20) NOT NULL, Name NVARCHAR(100));
CREATE TABLE Absences (ID INT NOT NULL PRIMARY KEY, Description NVARCHAR(100), RequestComments NTEXT);

INSERT INTO Users VALUES (1, 'admin', 1, 'EN'), (2, 'user', 0, 'NL'), (3, 'guest', 0, 'EN');
INSERT INTO Roles VALUES (1, 'Sales'), (2, 'Finance');
INSERT INTO UserRoles VALUES (2, 1);
INSERT INTO Languages VALUES ('DE', 'German', 'Deutsch'), ('EN', 'English', NULL), ('NL', 'Dutch', 'Nederlands');
INSERT INTO Terms VALUES (6450, 'NL', 'Geen gegevens gevonden.'), (11133, 'NL', 'Sectie'), (10189, 'NL', 'Titel');
INSERT INTO ExactLicense VALUES ('100200', 'Fabrikam Demo');
-- The host's easy lists are configured, so the section page offers the Easy List wizard.
INSERT INTO Settings VALUES (0, 'CSEasyListRequestType', '0');
INSERT INTO Absences VALUES (1, 'Absences of an employee', 'where EmpID = @P1 and Year = @P2'), (2, 'All absences', NULL);

-- The table of the host page HostItem.aspx (business component HostItems, stubs/host.repository.xml).
CREATE TABLE HostItems (ID INT NOT NULL PRIMARY KEY, Code NVARCHAR(20), Description NVARCHAR(100), Amount FLOAT, Active BIT, StartDate DATETIME, OwnerID UNIQUEIDENTIFIER, Status INT);
INSERT INTO HostItems VALUES
    (1, 'A-100', 'O''Brien''s desk', 1234.5, 1, '2026-03-01 00:00:00', '1b4e28ba-2fa1-11d2-883f-0016d3cca427', 2),
    (2, 'B-200', 'Chair', 75, 0, NULL, NULL, 1);
