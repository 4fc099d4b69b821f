CREATE TABLE Settings (
    CultureInfo TEXT,
    AllowAuditPurging BOOLEAN,
    BaseColor TEXT
);

CREATE TABLE Users (
    UserID TEXT PRIMARY KEY,
    FirstName TEXT,
    Surname TEXT,
    CultureInfo TEXT,
    SiteID INTEGER
);

CREATE TABLE SecurityAdministrators (
    UserID TEXT,
    Role TEXT
);

CREATE TABLE GridSettings (
    UserID TEXT,
    GridName TEXT,
    ScreenResolution TEXT,
    PageSize TEXT,
    PRIMARY KEY (UserID, GridName, ScreenResolution)
);

CREATE TABLE PasswordLists (
    PasswordListID INTEGER PRIMARY KEY,
    PasswordList TEXT,
    TreePath TEXT,
    Description TEXT,
    ImageFileName TEXT,
    Folder BOOLEAN,
    ListType TEXT
);

CREATE TABLE SiteLocations (
    SiteID INTEGER PRIMARY KEY,
    SiteLocation TEXT
);

CREATE TABLE Auditing (
    AuditID INTEGER PRIMARY KEY,
    AuditDate DATETIME,
    Platform INTEGER,
    UserID TEXT,
    IPAddress TEXT,
    HAInstance BOOLEAN,
    Activity TEXT,
    Description TEXT,
    PasswordListID INTEGER,
    PasswordID INTEGER,
    SiteID INTEGER
);

INSERT INTO Settings (CultureInfo, AllowAuditPurging, BaseColor) VALUES ('en-US', 1, '#4a8bc2');

INSERT INTO Users (UserID, FirstName, Surname, CultureInfo, SiteID) VALUES ('auditor', 'Site', 'Auditor', '', 0);

INSERT INTO SecurityAdministrators (UserID, Role) VALUES ('auditor', 'PS Auditing');
