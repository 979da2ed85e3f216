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
    JTDH VARCHAR(50), BGDH VARCHAR(50), DWYB VARCHAR(20), JTDZ VARCHAR(200), JTYB VARCHAR(20), SFZ VARCHAR(50), BirthDay DATETIME,
    RightID INT,
    CreateDate DATETIME NOT NULL DEFAULT (strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime'))
);

CREATE TABLE IF NOT EXISTS GroupMembers (
    GroupUID INT NOT NULL,
    MemberUID INT NOT NULL,
    Seq INT NOT NULL DEFAULT 0,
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
    SlMj SMALLINT NOT NULL DEFAULT 0,
    PRIMARY KEY (CID, UID)
);

-- Menu rows (MenuRight): No is the menu item's number (mId "m<No>"), Kind the level the menu is
-- for (DB, SERVER, ALLNET), Sequence the version number (row 999 holds the users' version),
-- NeedRight the CatalogRight bits of which the user needs one on the node (@CID) to get the row (0: none).
CREATE TABLE IF NOT EXISTS Menu (
    No INT NOT NULL PRIMARY KEY,
    Name VARCHAR(50),
    Kind VARCHAR(20) NOT NULL DEFAULT 'DB',
    Sequence INT NOT NULL DEFAULT 0,
    AdminOnly BIT NOT NULL DEFAULT 0,
    NeedRight INT NOT NULL DEFAULT 0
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

-- The catalogue (getcatalog, opencategory, getorgcategory, addcategory, addfile, RegUser): folders
-- (Suffix '#...': '#Category', '#OrgCategory' ...) and files (Suffix their extension), each under its
-- parent PID (NULL: the top, as the callers read it). GDBH marks a special folder (addcategory's tag): mireMexUser a user's info
-- box (Owner that user), mireMexMyArt and mireMexMyComm its articles and exchange zone, mireMexOrg an
-- organisation. Owner is the user who made the entry, Size a file's size in bytes, Tag its number (编号), FileNO
-- its sequence number (顺序号), Category_No a category's number (标识), StartDate and EndDate the dates its
-- files span (起始日期, 终止日期), which the property cards show; Operation the one it was made by (addcategory,
-- addfile), which garteRix's copy sends again.
CREATE TABLE IF NOT EXISTS Catalog (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    PID BIGINT,
    Subject VARCHAR(255), Suffix VARCHAR(50), GDBH VARCHAR(50),
    Owner INT NOT NULL DEFAULT 0, Author VARCHAR(50),
    FileDate DATETIME, Size INT NOT NULL DEFAULT 0,
    Mode SMALLINT NOT NULL DEFAULT 1, Kind SMALLINT NOT NULL DEFAULT 0, MjID SMALLINT NOT NULL DEFAULT 0,
    Tier SMALLINT NOT NULL DEFAULT 1, Tier_Sequence INT NOT NULL DEFAULT 0, State SMALLINT NOT NULL DEFAULT 0,
    BGQX SMALLINT NOT NULL DEFAULT 0, Quantity SMALLINT, Pages SMALLINT, Rela VARCHAR(255), Emergency VARCHAR(50),
    QZH VARCHAR(50), ArchiveNo VARCHAR(100), GeogID VARCHAR(50), ZTC VARCHAR(255), FLH VARCHAR(100),
    Description VARCHAR(2000),
    Tag VARCHAR(255), FileNO VARCHAR(50), Category_No INT, StartDate DATETIME, EndDate DATETIME,
    Operation VARCHAR(50),
    CreateDate DATETIME NOT NULL DEFAULT (strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime'))
);
CREATE INDEX IF NOT EXISTS CatalogPID ON Catalog (PID);

-- The stored content of a catalogue entry (GetFileContent): Files the entry's own (its description,
-- a file's body), Files_Ext the numbered extras (Sequence 1: the picture of a user's box).
CREATE TABLE IF NOT EXISTS Files (
    ID BIGINT NOT NULL PRIMARY KEY,
    ConTent BLOB
);
CREATE TABLE IF NOT EXISTS Files_Ext (
    ID BIGINT NOT NULL,
    Sequence INT NOT NULL,
    ConTent BLOB,
    PRIMARY KEY (ID, Sequence)
);

-- The steps of the process mails (addmailto, GetUserProcessing): the mail is catalogue entry CID, each
-- step (Batch, Sequence; MailID its own number) goes to user UID, with its process name (提醒 a
-- reminder), its sending time and its state (ProcessState 11: overdue), Taken (171: 2 and up locks the attachments).
CREATE TABLE IF NOT EXISTS MailTo (
    MailID INTEGER PRIMARY KEY AUTOINCREMENT,
    CID BIGINT NOT NULL,
    Batch SMALLINT NOT NULL DEFAULT 0,
    Sequence SMALLINT NOT NULL DEFAULT 0,
    UID INT NOT NULL,
    MailType TINYINT NOT NULL DEFAULT 0, Receiver VARCHAR(100), IsAnswer TINYINT NOT NULL DEFAULT 0, Days SMALLINT NOT NULL DEFAULT 0,
    Mode VARCHAR(50), Process VARCHAR(100), Officer VARCHAR(100), Address VARCHAR(200), Zip VARCHAR(20), Tel VARCHAR(500),
    MailToTime DATETIME, Description VARCHAR(500), SMS SMALLINT NOT NULL DEFAULT 0, Mphone VARCHAR(50), ProcessDesc VARCHAR(500),
    ProcessState SMALLINT NOT NULL DEFAULT 0, Taken SMALLINT NOT NULL DEFAULT 0
);

-- A file's content on its way in (ZaltaTro rsToBin): a SqlCommandBuilder adds the row (id the entry, Batch
-- a random number), then WriteFile moves its content into the table that the call names.
CREATE TABLE IF NOT EXISTS filetemp (
    id BIGINT NOT NULL, uid INT, size INT, Suffix VARCHAR(50), Batch INT NOT NULL, Temp VARCHAR(255), content BLOB,
    PRIMARY KEY (id, Batch)
);

-- The daybook of the process mails (adddaybook): one entry per step taken on mail CID, its text in DAYBOOKFILES.
CREATE TABLE IF NOT EXISTS DayBook (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    CID BIGINT NOT NULL, Batch SMALLINT, Sequence SMALLINT, MailID BIGINT, UID INT, Time DATETIME,
    Process VARCHAR(100), Author VARCHAR(100), Address VARCHAR(200), Description VARCHAR(2000),
    SendTo INT, SMS SMALLINT, Mphone VARCHAR(50), Subject VARCHAR(500)
);
CREATE TABLE IF NOT EXISTS DAYBOOKFILES (
    ID BIGINT NOT NULL PRIMARY KEY,
    ConTent BLOB, Suffix VARCHAR(20)
);

-- The attachments of a process mail's batch (Mail_Attach_Append carries them on to a new batch).
CREATE TABLE IF NOT EXISTS Mail_Attach (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    CID BIGINT NOT NULL, Batch SMALLINT NOT NULL, Sequence SMALLINT NOT NULL DEFAULT 0,
    Subject VARCHAR(255), Suffix VARCHAR(50), Size INT, FileDate DATETIME, ConTent BLOB
);

-- The secret levels (GetMj; Catalog.MjID) and the retention periods (GetBGQX; Catalog.BGQX).
CREATE TABLE IF NOT EXISTS Mj (
    MjID SMALLINT NOT NULL PRIMARY KEY, Name VARCHAR(50), Description VARCHAR(255)
);
CREATE TABLE IF NOT EXISTS BGQX (
    ID INT NOT NULL PRIMARY KEY, BGQX VARCHAR(50)
);

-- The states of an entry or a process step (GetState; Catalog.State): OFR, PSR the rights a process step gives.
CREATE TABLE IF NOT EXISTS State (
    ID SMALLINT NOT NULL PRIMARY KEY, StateName VARCHAR(50), OFR INT NOT NULL DEFAULT 0, PSR INT NOT NULL DEFAULT 0, Description VARCHAR(255)
);
-- The stock limits of a goods entry (GetGoodsMaxMin, updateGoodsMaxMin).
CREATE TABLE IF NOT EXISTS GoodsMaxMin (
    CID BIGINT NOT NULL PRIMARY KEY, MaxQuantity SMALLINT, MinQuantity SMALLINT
);
-- The descriptions given to servers and databases (ReDescribeServer, ReDescribeDataBase; getdbname gives them).
CREATE TABLE IF NOT EXISTS Servers (
    Name VARCHAR(128) NOT NULL COLLATE NOCASE PRIMARY KEY, Description VARCHAR(255)
);
CREATE TABLE IF NOT EXISTS DataBases (
    ServerName VARCHAR(128) NOT NULL COLLATE NOCASE, DataBaseName VARCHAR(128) NOT NULL COLLATE NOCASE, Description VARCHAR(255),
    PRIMARY KEY (ServerName, DataBaseName)
);

-- The pictures of a daybook entry or mail (rsToBin into DAYBOOKIMG: Batch the picture's number, ImgID its name
-- from Temp) and each user's script (his signature picture, QuatatixUserScript, ID the user), read by getImgData.
CREATE TABLE IF NOT EXISTS DayBookImg (
    ID BIGINT NOT NULL, Batch INT NOT NULL, ImgID VARCHAR(50), Suffix VARCHAR(50), ConTent BLOB,
    PRIMARY KEY (ID, Batch)
);
CREATE TABLE IF NOT EXISTS QuatatixUserScript (
    ID INT NOT NULL PRIMARY KEY, Suffix VARCHAR(50), ConTent BLOB
);
-- A person entry's photo (rsToBin into personphoto from the entry's header, DelFile takes it away).
CREATE TABLE IF NOT EXISTS personphoto (
    ID BIGINT NOT NULL PRIMARY KEY,
    ConTent BLOB
);
-- The urgencies a card offers (GetEmergency; Catalog.Emergency).
CREATE TABLE IF NOT EXISTS Emergency (
    ID INT NOT NULL PRIMARY KEY, Emergency VARCHAR(50)
);
-- The document numbers (文号) given out per year and prefix (QuatatixFWbh): Bh the next number of prefix Wjz.
CREATE TABLE IF NOT EXISTS FWbh (
    YearNo INT NOT NULL, Wjz VARCHAR(50) NOT NULL, Bh INT NOT NULL DEFAULT 1, PRIMARY KEY (YearNo, Wjz)
);
-- The subject terms (getZTC, UpdateZTC): the term, its related terms (Gfc), class number (FLH), remarks.
CREATE TABLE IF NOT EXISTS t_ZTC (
    ZTCID VARCHAR(50) NOT NULL PRIMARY KEY, ZTC VARCHAR(100), Gfc VARCHAR(255), FLH VARCHAR(50), Description VARCHAR(255)
);
-- The paper copies of an entry (AddPaper, getpapers, UpdatePaperState), numbered by Sequence.
CREATE TABLE IF NOT EXISTS Papers (
    CID BIGINT NOT NULL, Sequence SMALLINT NOT NULL, State VARCHAR(50) NOT NULL DEFAULT '正常', Borrower VARCHAR(50),
    borrowid INT, Frequency INT NOT NULL DEFAULT 0, Description VARCHAR(255), PRIMARY KEY (CID, Sequence)
);
-- The geographic maps (GeogMapInfo; the picture through rsToBin/WriteFile into ConTent, by ID).
CREATE TABLE IF NOT EXISTS GeogMap (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, MapName VARCHAR(100), MapWidth INT, MapHeith INT, Suffix VARCHAR(50), Size INT, ConTent BLOB
);
-- The search conditions of a saved-search category (246 card-os.aspx: GetSearchPara, UpdateSearchPara).
CREATE TABLE IF NOT EXISTS SearchPara (
    CID BIGINT NOT NULL PRIMARY KEY, SearchWord VARCHAR(255), StartDate DATETIME, EndDate DATETIME,
    FullText TINYINT, OtherField TINYINT, Category TINYINT, Catalog TINYINT, XMLa SMALLINT, StrOrder VARCHAR(255),
    CategoryID BIGINT, Description VARCHAR(255)
);
-- An entry's extra fields (GetOtherField, UpdateOtherField, UpdateOtherFieldValue), where it copied them from
-- (UpdateOtherFieldRefers) and who may read or write one of them (QtRightInfo).
CREATE TABLE IF NOT EXISTS OtherField (
    CID BIGINT NOT NULL, Sequence SMALLINT NOT NULL, Name VARCHAR(100), OfType SMALLINT, SubItems VARCHAR(2000), Value VARCHAR(2000),
    PRIMARY KEY (CID, Sequence)
);
CREATE TABLE IF NOT EXISTS OtherFieldRefer (
    CID BIGINT NOT NULL PRIMARY KEY, FromCID BIGINT
);
CREATE TABLE IF NOT EXISTS OtherFieldRight (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, Sequence SMALLINT NOT NULL, UID INT NOT NULL, RID INT NOT NULL DEFAULT 0
);
-- An entry's field labels (UpdateProp, GetProp; 256's ProName.aspx): Prop its own, PropSub those it and the entries below it take.
CREATE TABLE IF NOT EXISTS Prop (
    CID BIGINT NOT NULL PRIMARY KEY, Prop VARCHAR(255), PropSub VARCHAR(255)
);
-- An entry's card display set, one per entry (PropDispInfo; kept by 287's modcardmu.aspx, 089's Card_MuSie.aspx,
-- 326's Card_MuFr.aspx): the fields shown and their names, comma-separated, SorO, DefDisp (20-24 the combined card).
CREATE TABLE IF NOT EXISTS PropDisp (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, FieldName VARCHAR(2000), DispName VARCHAR(2000), DefDisp SMALLINT, SorO SMALLINT
);
-- The file types a new file can take (mireMexAddFile, 332: filetemplates, read as a table).
CREATE TABLE IF NOT EXISTS filetemplates (
    Suffix VARCHAR(50) NOT NULL PRIMARY KEY, Description VARCHAR(100)
);
-- An extra's title, type and date (AddFile_Ext; getfile_ext gives them, 341's card edit changes them), by its
-- entry and number in Files_Ext.
CREATE TABLE IF NOT EXISTS Files_ExtInfo (
    ID BIGINT NOT NULL, Sequence INT NOT NULL, Subject VARCHAR(255), Suffix VARCHAR(50), FileDate DATETIME,
    PRIMARY KEY (ID, Sequence)
);
-- The process models, flow templates (155's save.aspx: SaveToProcessModel from a mail's batch, UpdateProcessModel,
-- GetProcessModel): Prop 0 shared (UID 0), 1 a group's, 2 a user's; PMUID the author. Their steps (ProcessMMailto) and
-- the form file of each (ProcessModelForm, 145's upload: ProcessModelFormInfo).
CREATE TABLE IF NOT EXISTS ProcessModel (
    PMID INTEGER PRIMARY KEY AUTOINCREMENT, Subject VARCHAR(255), Tag VARCHAR(255), UID INT NOT NULL DEFAULT 0,
    Sequence SMALLINT NOT NULL DEFAULT 0, PMUID INT, "Desc" VARCHAR(500), Prop SMALLINT NOT NULL DEFAULT 0, Size INT, Content BLOB
);
CREATE TABLE IF NOT EXISTS ProcessMMailto (
    PMMID INTEGER PRIMARY KEY AUTOINCREMENT, PMID INT NOT NULL, Sequence SMALLINT, Mode VARCHAR(50), MailType TINYINT,
    Process VARCHAR(100), ProcessDesc VARCHAR(500), Receiver VARCHAR(100), UID INT, IsAnswer TINYINT, Days SMALLINT,
    SMS SMALLINT, Mphone VARCHAR(50), Tel VARCHAR(500)
);
CREATE TABLE IF NOT EXISTS ProcessModelForm (
    PMFID INTEGER PRIMARY KEY AUTOINCREMENT, PMID INT NOT NULL UNIQUE, Description VARCHAR(500), Size BIGINT, Content BLOB
);
-- The marker points of the maps (GeogMapPointInfo: 192 Add-point.aspx, 201 GeogMap/Default.aspx).
CREATE TABLE IF NOT EXISTS GeogMapPoint (
    PointID INTEGER PRIMARY KEY AUTOINCREMENT, GeogStr VARCHAR(255), MapID INT, PointX INT, PointY INT, ShowMode INT
);
-- The storage locations (GetGeog, UpdateGeog, IsGeogID: 245 addgeog.aspx), which entries name in GeogID.
CREATE TABLE IF NOT EXISTS Geog (
    GeogID VARCHAR(50) NOT NULL PRIMARY KEY, Zone VARCHAR(100), Description VARCHAR(255)
);
-- The delegations of process mails (GetMailAgent, AddMailAgent, CancelMailAgent: 297 mailagent.aspx): user CUID's mails go to AUID from FromTime to ToTime; State 0 in force, 1 ended.
CREATE TABLE IF NOT EXISTS MailAgent (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, CUID INT NOT NULL, AUID INT NOT NULL, Subject VARCHAR(255),
    FromTime DATETIME, ToTime DATETIME, Description VARCHAR(500), State SMALLINT NOT NULL DEFAULT 0
);
-- The fields of a process model's form (ProcessModelFormControlInfo: 280's processmail_bdedit.aspx?PMID=), the steps
-- whose opinions a field shows (ProcessMcD), and 243's test table of form fields (FormControl, its own SQL).
CREATE TABLE IF NOT EXISTS ProcessModelFormControl (
    PMFcID INTEGER PRIMARY KEY AUTOINCREMENT, PMFID INT NOT NULL, Sequence SMALLINT, Name VARCHAR(100), OfType SMALLINT,
    SubItems VARCHAR(2000), Value VARCHAR(4000), CanWrite VARCHAR(500), Description VARCHAR(500)
);
CREATE TABLE IF NOT EXISTS ProcessMcD (
    PMcDID INTEGER PRIMARY KEY AUTOINCREMENT, PMMID INT, PMFcID INT
);
CREATE TABLE IF NOT EXISTS FormControl (
    TbID BIGINT, CID BIGINT, BachId INT, ofType SMALLINT, Name VARCHAR(100), Sequence SMALLINT, Value VARCHAR(4000),
    Decription VARCHAR(500), CanWrite VARCHAR(500)
);
-- A process mail's form (MailFormInfo: 280's processmail_bdedit.aspx?CID=&MailId=), its fields (MailFormControlInfo,
-- read and filled in by 152's ProcessForm.ascx) and the steps whose opinions a field shows (MailFcD).
CREATE TABLE IF NOT EXISTS MailForm (
    MailFID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, MailID BIGINT, Description VARCHAR(500), Size BIGINT, Content BLOB
);
CREATE TABLE IF NOT EXISTS MailFormControl (
    MFcID INTEGER PRIMARY KEY AUTOINCREMENT, MailFID INT NOT NULL, CID BIGINT, Sequence SMALLINT, Name VARCHAR(100), OfType SMALLINT,
    SubItems VARCHAR(2000), Value VARCHAR(4000), CanWrite VARCHAR(500), Description VARCHAR(500)
);
CREATE TABLE IF NOT EXISTS MailFcD (
    MailfcDID INTEGER PRIMARY KEY AUTOINCREMENT, MailID BIGINT, MFcID INT
);
-- The reminders (督办) given on process-mail steps (AddProcessTrace, GetProcessTrace: 225 processtrace.aspx, 293 MailViewRpt4.aspx).
CREATE TABLE IF NOT EXISTS ProcessTrace (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT, MailID BIGINT, Batch INT, Sequence INT, PSDate DATETIME, Mode INT,
    Process VARCHAR(100), CNameR VARCHAR(100), CNameT VARCHAR(100), SMSPhone VARCHAR(255), Description VARCHAR(1000)
);
-- Where an entry's content (CID, Sequence 0 its body, n its extra n) lies on the file server (FilesDirInfo, ClearFiles: 307 FileSavePro):
-- FileDir under the system parameter FileSysDir.
CREATE TABLE IF NOT EXISTS FilesDir (
    DID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, Sequence SMALLINT NOT NULL DEFAULT 0, Suffix VARCHAR(50), FileDir VARCHAR(500)
);
-- Attendance (003 KQSystem): a user's settings (SL_KQUserInfo: CkAdmin 0 none, 1 all groups, 2 group GP); his plan of a
-- day (KQWorkTimeInfo, the day row that SL_KQDataInfo gives: Part periods StartTimeN-EndTimeN); his punches
-- (KQDataInfo, InorOut 1 in, 2 out); the administrators' entries (KQUpdateInfo: N1/N2 a period's time set, 3 the
-- day's hours, 70 going out).
CREATE TABLE IF NOT EXISTS KQUserInfo (
    UID INT NOT NULL PRIMARY KEY, WorkerID VARCHAR(50), CkAdmin TINYINT NOT NULL DEFAULT 0, GP INT, Mac VARCHAR(50),
    WorkType TINYINT, RuZhiShiJian DATETIME, NianJia TINYINT
);
CREATE TABLE IF NOT EXISTS KQWorkTimeInfo (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, UID INT NOT NULL, WName VARCHAR(50), StartY TINYINT, EndY TINYINT,
    Part TINYINT NOT NULL DEFAULT 0, StartTime1 DATETIME, EndTime1 DATETIME, StartTime2 DATETIME, EndTime2 DATETIME,
    StartTime3 DATETIME, EndTime3 DATETIME, StartTime4 DATETIME, EndTime4 DATETIME, Whour FLOAT, Description VARCHAR(500),
    KQType TINYINT, PlanNo INT, WorkDate DATETIME, PlanHour FLOAT, OHour FLOAT, VHour FLOAT, IsCheck TINYINT
);
CREATE TABLE IF NOT EXISTS KQDataInfo (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, UID INT NOT NULL, WorkDate DATETIME, CheckTime DATETIME, InorOut TINYINT,
    Mac VARCHAR(50), Description VARCHAR(500)
);
CREATE TABLE IF NOT EXISTS KQUpdateInfo (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, UID INT NOT NULL, WorkDate DATETIME, InorOut SMALLINT, CheckTime DATETIME,
    Whour FLOAT, PlanHour FLOAT, OHour FLOAT, VHour FLOAT, Description VARCHAR(500), Createtime DATETIME, OperationUid INT
);
-- Attendance (003's KQSystem): the kinds of leave (Category 200) and of work time (50) (SL_KQGetJia, seeded); leave
-- and business trips, a row a day, the days of one entry sharing a PlanNo (SL_KQLeaveInfo, SL_KQTravelInfo).
CREATE TABLE IF NOT EXISTS KQJia (
    Jia INT NOT NULL PRIMARY KEY, JiaName VARCHAR(50), Category TINYINT NOT NULL
);
CREATE TABLE IF NOT EXISTS KQLeaveInfo (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, UID INT NOT NULL, WName VARCHAR(255), StartTime DATETIME, EndTime DATETIME,
    WHour FLOAT, Category TINYINT, Description VARCHAR(500), PlanNo INT NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS KQTravelInfo (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, UID INT NOT NULL, Subject VARCHAR(255), PlanNo INT NOT NULL DEFAULT 0,
    StartTime DATETIME, EndTime DATETIME, Whour FLOAT, RestDays TINYINT, IsCheck TINYINT
);
-- A user's working hours of each weekday, WWeek 0 Sunday (SL_KQWorkTypeInfo: SetWorkTimeInfo.aspx).
CREATE TABLE IF NOT EXISTS KQWorkTypeInfo (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, UID INT NOT NULL, WWeek TINYINT NOT NULL, WName VARCHAR(50), StartY TINYINT, EndY TINYINT,
    Part TINYINT NOT NULL DEFAULT 0, StartTime1 DATETIME, EndTime1 DATETIME, StartTime2 DATETIME, EndTime2 DATETIME,
    StartTime3 DATETIME, EndTime3 DATETIME, StartTime4 DATETIME, EndTime4 DATETIME, Whour FLOAT, Description VARCHAR(500)
);
-- The old chat (002 Chat.ChatCls): its rooms (MRoomInfo), who is in them or may enter them (MMembersInfo), what was said
-- (MRecordInfo; the text in ConTent through WriteFile) and the rooms' display styles (MRoomStyleInfo).
CREATE TABLE IF NOT EXISTS MRoom (
    MID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT, MName VARCHAR(255), MDesc VARCHAR(500), MNews BLOB, StartDate DATETIME, EndDate DATETIME,
    IsEnable TINYINT NOT NULL DEFAULT 1, IsSecrets TINYINT NOT NULL DEFAULT 0, AllowAnyone TINYINT NOT NULL DEFAULT 0, OnlineUserCount INT NOT NULL DEFAULT 0, MUID INT
);
CREATE TABLE IF NOT EXISTS MMembers (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, MID INT NOT NULL, MUID INT NOT NULL, Sequence SMALLINT, Description VARCHAR(500), IsOnline TINYINT NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS MRecord (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, MID INT NOT NULL, MName VARCHAR(255), SenderUID INT, TargetUID INT, Suffix VARCHAR(50), CreateDate DATETIME,
    Description VARCHAR(500), ConTent BLOB
);
CREATE TABLE IF NOT EXISTS MRoomStyle (
    UIStyleID INTEGER PRIMARY KEY AUTOINCREMENT, UIStyleName VARCHAR(100), MID INT, FontName VARCHAR(100), FontSize SMALLINT, Italic TINYINT,
    UderLine TINYINT, FontColor VARCHAR(50), Suffix VARCHAR(50), BackGroundColor VARCHAR(50)
);
-- The lendings of paper copies (AddBorrow, getborrow: 310 Card_Pa_Borrow.aspx, 172's list jyqd).
CREATE TABLE IF NOT EXISTS Borrow (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, Sequence SMALLINT, Mode VARCHAR(50), Borrower VARCHAR(50), Bo_Officer VARCHAR(50),
    Ratifier VARCHAR(50), Address VARCHAR(100), Bo_Time DATETIME, Re_Time DATETIME, Re_Officer VARCHAR(50), Description VARCHAR(255)
);
-- The reminders set on files (PromptInfo: 232, 292, 277, 310's lendings): to user AdminUID from StartTime to EndTime, Promint1 the
-- period (1 daily ... 9 once or a lending's return, Promint3 the lending), Promint2 1 with an SMS to PromCHR2, Status 9 done; MailID its step in MailTo (提醒).
CREATE TABLE IF NOT EXISTS PromptInfo (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, OperUID INT, AdminUID INT, Decription VARCHAR(500),
    StartTime DATETIME, EndTime DATETIME, Status SMALLINT NOT NULL DEFAULT 0, Promint1 INT, Promint2 INT, Promint3 INT,
    PromCHR1 VARCHAR(255), PromCHR2 VARCHAR(255), PromCHR3 VARCHAR(255), MailID INT
);
-- Job posts (GetRole, AddRole, ClearRole): a post's name and the right bits (RightID) it gives.
CREATE TABLE IF NOT EXISTS Role (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, Name VARCHAR(100), RightID INT NOT NULL DEFAULT 0, Description VARCHAR(500)
);
-- The folder an entry in a recycle bin was deleted from (DeleteCatalog; UnDeleteCatalog puts it back there).
CREATE TABLE IF NOT EXISTS RecycleBin (
    ID BIGINT NOT NULL PRIMARY KEY, PID BIGINT
);
-- Goods taken in and given out of an entry (108's addgoodsin, addgoodsout; getgoodsin, getgoodsout): GoodsUser, whom they were given to, is NULL for goods taken in.
CREATE TABLE IF NOT EXISTS GoodsInOut (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, Quantity SMALLINT NOT NULL DEFAULT 0, InOutDate DATETIME,
    Officer VARCHAR(50), Description VARCHAR(500), GoodsUser VARCHAR(50)
);

-- The public site's name registrations (MingChengInfo; database MingCheng, 093 CheckName, 096 ActionPage).
CREATE TABLE IF NOT EXISTS MingChengInfo (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, MingCheng VARCHAR(10) NOT NULL, XingMing CHAR(10), ShuoMing VARCHAR(255), NianLing TINYINT,
    XingBie VARCHAR(2), ZhiYe VARCHAR(20), WenHuaChengDu VARCHAR(10), SuoZaiShengFen VARCHAR(10), LianXiDiZhi VARCHAR(50),
    YouZhengBianMa CHAR(6), LianXiDianHua VARCHAR(50), DianZiYouXiang VARCHAR(50), TiJiaoIP VARCHAR(50), Time DATETIME DEFAULT CURRENT_TIMESTAMP
);
-- The purposes and effects a login is asked for (049 PETotal; LoginLog's LPurpose, LEffect; 299's statistics).
CREATE TABLE IF NOT EXISTS LPurpose (LPID INTEGER PRIMARY KEY, LPName VARCHAR(50));
CREATE TABLE IF NOT EXISTS LEffect (LEID INTEGER PRIMARY KEY, LEName VARCHAR(50));
-- Report templates (entries of #RptTpls) linked to an entry and those below it (141 rptlink, 158 tbprint).
CREATE TABLE IF NOT EXISTS Rpt (
    IDx INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, RptCID BIGINT, RptName VARCHAR(255), Sx INT, Tag VARCHAR(50), Description VARCHAR(500)
);
-- Each user's password-recovery question (Para1) and answer (Para2): updateusermq (274 chpara.aspx), getusermm.
CREATE TABLE IF NOT EXISTS UserMQ (
    UID INT NOT NULL PRIMARY KEY, Para1 VARCHAR(255), Para2 VARCHAR(255)
);
-- An enterprise entry's investments (DwtzInfo: 031, 032), Seq 1 up within CID.
CREATE TABLE IF NOT EXISTS Dwtz (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, CID BIGINT NOT NULL, Seq SMALLINT, TzDate DATETIME, TzXM VARCHAR(255), TzDw VARCHAR(50),
    TzJe1 MONEY, TzJe2 MONEY, TzJe3 MONEY, TzJe4 MONEY, TzJe5 MONEY, TzJe6 MONEY, TzJe7 MONEY, TzJe8 MONEY,
    Desc1 VARCHAR(2000), Desc2 VARCHAR(2000), Desc3 VARCHAR(2000)
);
