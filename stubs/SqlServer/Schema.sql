-- Stands in for SQL Server: the tables of one database (SQLite), created at every start when missing.
-- Columns are the ones the ZaltaTro callers and their pages read and write.

-- Users and groups (IsMember = 1 for a group). Pslwd holds the MD5 hash (hex) the pages send.
CREATE TABLE IF NOT EXISTS Users (
    UID INTEGER PRIMARY KEY AUTOINCREMENT,
    Name VARCHAR(50) NOT NULL COLLATE NOCASE UNIQUE,
    CName VARCHAR(50),
    Pslwd VARCHAR(50) NOT NULL DEFAULT '',
    UidMode INT NOT NULL DEFAULT 0,
    IsMember TINYINT NOT NULL DEFAULT 0,
    IsSysAdmin TINYINT NOT NULL DEFAULT 0,
    Address VARCHAR(200), Zip VARCHAR(20), Tel VARCHAR(50), MailBox VARCHAR(200), Email VARCHAR(100),
    Description VARCHAR(500), Pw SMALLINT NOT NULL DEFAULT 0,
    xingbie VARCHAR(10), GZDW VARCHAR(100), SZBM VARCHAR(100), DRZW VARCHAR(100), DWDZ VARCHAR(200), YDDH VARCHAR(50),
    RightID INT,
    CreateDate DATETIME NOT NULL DEFAULT (strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime'))
);

CREATE TABLE IF NOT EXISTS GroupMembers (
    GroupUID INT NOT NULL,
    MemberUID INT NOT NULL,
    PRIMARY KEY (GroupUID, MemberUID)
);

-- System parameters (GetSysPara): name and value.
CREATE TABLE IF NOT EXISTS SysPara (
    SysPara VARCHAR(50) NOT NULL COLLATE NOCASE PRIMARY KEY,
    SysValue VARCHAR(255),
    Description VARCHAR(200)
);

-- Rights of a user or group (UID) on a catalog entry (CID): the bits Cls_GetRight reads.
CREATE TABLE IF NOT EXISTS CatalogRight (
    CID BIGINT NOT NULL,
    UID INT NOT NULL,
    RightCode INT NOT NULL DEFAULT 0,
    PRIMARY KEY (CID, UID)
);

-- Menu rows (MenuRight): No is the menu item's number (mId "m<No>"), Kind the level the menu is
-- for (DB, SERVER, ALLNET), Sequence the version number (row 999 holds the users' version).
CREATE TABLE IF NOT EXISTS Menu (
    No INT NOT NULL PRIMARY KEY,
    Name VARCHAR(50),
    Kind VARCHAR(20) NOT NULL DEFAULT 'DB',
    Sequence INT NOT NULL DEFAULT 0,
    AdminOnly BIT NOT NULL DEFAULT 0
);

-- Login log (logininfo, LPEOtherInfo).
CREATE TABLE IF NOT EXISTS LoginLog (
    LID INTEGER PRIMARY KEY AUTOINCREMENT,
    UID INT NOT NULL,
    StartTime DATETIME, EndTime DATETIME, ActiveTime DATETIME,
    LoginIP VARCHAR(50), Lsession VARCHAR(100), CBrowser VARCHAR(200),
    OnlineStatus TINYINT NOT NULL DEFAULT 0,
    Description VARCHAR(500),
    LPurpose TINYINT, LEffect TINYINT,
    LPOther VARCHAR(4000), LEOther VARCHAR(4000)
);

-- Short messages (SMSreceive, SMSsendGet, SMSsendOK): Status 0 waiting to be sent, 9 sent, 7 failed,
-- 2 received; ReplyTo the message a received one answers; oUid the user who filed it.
CREATE TABLE IF NOT EXISTS SMS (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Mphone VARCHAR(50), Subject VARCHAR(500), ToName VARCHAR(50),
    Status SMALLINT NOT NULL DEFAULT 0,
    ReplyTo INT NOT NULL DEFAULT 0,
    oUid INT,
    SendTime DATETIME NOT NULL DEFAULT (strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime'))
);
