CREATE TABLE Users (
    UserKey INTEGER PRIMARY KEY,
    UserName TEXT NOT NULL UNIQUE,
    Password TEXT NOT NULL,
    Email TEXT NOT NULL DEFAULT '',
    DisplayName TEXT NOT NULL DEFAULT '',
    GroupName TEXT NOT NULL DEFAULT '',
    Gender INTEGER NOT NULL DEFAULT 0,
    Phone TEXT NOT NULL DEFAULT '',
    IsManager INTEGER NOT NULL DEFAULT 0,
    IsAdmin INTEGER NOT NULL DEFAULT 0,
    Photo BLOB,
    AccessToken TEXT
);

CREATE TABLE Groups (
    GroupKey INTEGER PRIMARY KEY,
    GroupName TEXT NOT NULL UNIQUE,
    FilterGroupType INTEGER NOT NULL,
    RestrictionGroupKeys TEXT NOT NULL DEFAULT ''
);

-- Written by the server that tracks users' presence.
CREATE TABLE StatusHistory (
    UserKey INTEGER NOT NULL,
    StatusDate DATETIME NOT NULL,
    Status TEXT NOT NULL
);

INSERT INTO Users (UserName, Password, DisplayName, IsManager, IsAdmin) VALUES ('admin', 'admin', 'Administrator', 1, 1);
