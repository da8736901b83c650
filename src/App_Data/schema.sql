CREATE TABLE HANodes (
    HANodeID INTEGER PRIMARY KEY AUTOINCREMENT,
    ServerName TEXT NOT NULL,
    BuildNo TEXT NOT NULL,
    HAMode TEXT NOT NULL,
    InstallPath TEXT NOT NULL,
    PollHeartbeatTime DATETIME
);

CREATE TABLE SecurityAdminRoles (
    UserID INTEGER NOT NULL,
    RoleName TEXT NOT NULL,
    PRIMARY KEY (UserID, RoleName)
);

CREATE TABLE GridSettings (
    UserID INTEGER NOT NULL,
    GridName TEXT NOT NULL,
    ScreenResolution TEXT NOT NULL,
    PageSize INTEGER NOT NULL,
    PRIMARY KEY (UserID, GridName, ScreenResolution)
);
