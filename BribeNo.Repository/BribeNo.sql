-- The add-on's tables, and the data dictionary rows of BribeNoSections.SectionType.
CREATE TABLE BribeNoSupportedPages (
    ID UNIQUEIDENTIFIER NOT NULL PRIMARY KEY,
    ASPXPage NVARCHAR(100) NOT NULL,
    Caption NVARCHAR(100),
    CaptionID INT,
    IsMaintScreen BIT NOT NULL DEFAULT 0,
    DefaultColumn NVARCHAR(100),
    DefaultRow NVARCHAR(100),
    TableName NVARCHAR(100),
    KeyColumn NVARCHAR(100),
    KeyInputField NVARCHAR(100),
    BusinessComponent NVARCHAR(100),
    syscreated DATETIME,
    sysmodified DATETIME
);

CREATE TABLE BribeNoSections (
    ID UNIQUEIDENTIFIER NOT NULL PRIMARY KEY,
    PageID UNIQUEIDENTIFIER NOT NULL REFERENCES BribeNoSupportedPages (ID),
    Caption NVARCHAR(100),
    CaptionID INT,
    CaptionXML NTEXT,
    SectionType CHAR(1) NOT NULL DEFAULT 'S',
    ParentSectionID UNIQUEIDENTIFIER,
    ShowCaption BIT NOT NULL DEFAULT 1,
    Enabled BIT NOT NULL DEFAULT 1,
    Description NVARCHAR(255),
    RoleIDs NVARCHAR(255),
    Criteria NTEXT,
    Script NTEXT,
    DisplayOrder INT,
    syscreated DATETIME,
    sysmodified DATETIME
);

INSERT INTO DDtests (TableName, FieldName, DatabaseChar, Description, TermID) VALUES
    ('BribeNoSections', 'SectionType', 'S', 'Section', 0),
    ('BribeNoSections', 'SectionType', 'T', 'Tab page', 0);
