CREATE TABLE [ADDomains] (
    [ADDomainID] INTEGER PRIMARY KEY,
    [ADDomainNetBIOS] TEXT NOT NULL COLLATE NOCASE,
    [ADDomainLDAP] TEXT NOT NULL,
    [FQDN] TEXT NOT NULL,
    [DefaultDomain] BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE [PasswordLists] (
    [PasswordListID] INTEGER PRIMARY KEY,
    [PasswordList] TEXT NOT NULL,
    [ImageFileName] TEXT
);

CREATE TABLE [Users] (
    [UserID] TEXT PRIMARY KEY COLLATE NOCASE,
    [FirstName] TEXT NOT NULL,
    [Surname] TEXT NOT NULL
);

CREATE TABLE [Auditing] (
    [AuditingID] INTEGER PRIMARY KEY,
    [UserID] TEXT NOT NULL,
    [ActivityType] TEXT NOT NULL,
    [Description] TEXT NOT NULL,
    [PasswordListID] INTEGER NOT NULL,
    [PasswordID] INTEGER NOT NULL,
    [AuditDateTime] DATETIME NOT NULL
);
