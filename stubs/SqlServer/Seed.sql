-- Stands in for SQL Server: the rows a database gets at its first start only.
-- The administrator (login admin, password admin: MD5 hash below), user id 10001 as the desktop
-- tools send it (QuatatixDbTo, the setup tool, SMS). User ids are clear of the small numbers GetUsers
-- takes as modes.
INSERT INTO Users (UID, Name, CName, Pslwd, IsSysAdmin) VALUES (10001, 'admin', '系统管理员', '21232F297A57A5A743894A0E4A801FC3', 1);
-- The guest account "anyone" (empty password), under which the SMS scheduler (002 SMS: SetUidPsw) and
-- the guest logins (003 LoginAnyone, RegisterConn) work.
INSERT INTO Users (UID, Name, CName, Pslwd) VALUES (10000, 'anyone', '匿名用户', '');
-- The groups whose online members 080 lists to a visitor (ChatNew/WebServiceEntrance.aspx): 50044 销售 (type=XS), 50043 技术
-- (type=JS), as 052 makes a group (UidMode 50000), with no members (042's member page adds them). Users and groups made
-- later number on from 50045 (the AUTOINCREMENT counter passes the largest UID).
INSERT INTO Users (UID, Name, CName, UidMode, IsMember, Description) VALUES (50043, '技术', '技术', 50000, 1, '在线技术支持'),
    (50044, '销售', '销售', 50000, 1, '在线销售咨询');
-- The version row that the login reads (MenuRight, RightCode 999).
INSERT INTO Menu (No, Name, Kind, Sequence) VALUES (999, '版本', 'DB', 1);
-- The context menu of a node of the database tree (270 MisFrame/rightmenu.aspx, web/MisFrame/MenuData.xml):
-- refresh for everyone; new folder (write, 256), new file and upload (new file, 32) by the rights on the node.
INSERT INTO Menu (No, Name, Kind, NeedRight) VALUES (1, '刷新', 'DB', 0), (45, '新建目录', 'DB', 256), (46, '新建文件', 'DB', 32), (102, '上传文件', 'DB', 32);
-- The folder as the default pre-archive box (312; administrators), as the user's send box (351); a category's entries
-- renumbered (335), an entry's archive number (336): by the write right on the node.
INSERT INTO Menu (No, Name, Kind, AdminOnly, NeedRight) VALUES (39, '设为默认预归档箱', 'DB', 1, 0), (107, '设为默认发送箱', 'DB', 0, 0), (40, '自动排序', 'DB', 0, 256), (41, '修改档号', 'DB', 0, 256);
-- The folder as the notice box (gAID, which 258's desktop and 106's 发布公告 read; administrators).
INSERT INTO Menu (No, Name, Kind, AdminOnly, NeedRight) VALUES (38, '设为公告箱', 'DB', 1, 0);
-- The folder as the user's address book (108, tree.aspx through 067's setstate: gMyTXL<uid>).
INSERT INTO Menu (No, Name, Kind, AdminOnly, NeedRight) VALUES (108, '设为个人通讯录', 'DB', 0, 0);
-- The folder as the forum (36, gBbsID, which 207 searches; administrators) and as the user's inbox (37, g<uid>: 185's 复制, 170, 187, 255), through 067's setstate.
INSERT INTO Menu (No, Name, Kind, AdminOnly, NeedRight) VALUES (36, '设为论坛目录', 'DB', 1, 0), (37, '设为收件箱', 'DB', 0, 0);
-- The main frame's own layout: the main frameset shown (MisAllCtrl), the optional home pages off.
INSERT INTO SysPara (SysPara, SysValue, Description) VALUES
    ('MisAllCtrl', '1', '主框架'),
    ('MisInfoBox', '0', '信息通主页'),
    ('MisMailBox', '0', '邮箱主页'),
    ('MisForum', '0', '内部交流'),
    ('MisCheckWork', '0', '签到'),
    ('MisCommune', '0', '同事录'),
    ('MisClientManage', '0', '客户管理'),
    ('MisInfoSearch', '0', '信息检索'),
    ('gLPETotal', '0', '登录评价');
-- The secret levels and retention periods that entries take and the search forms offer; 5 the level of a new file given none
-- (003's and 002's AddFile, 118, 200, VeldeLix), the last that 106, 143 and 323 offer first.
INSERT INTO Mj (MjID, Name) VALUES (0, '公开'), (1, '内部'), (2, '秘密'), (3, '机密'), (4, '绝密'), (5, '普通');
INSERT INTO BGQX (ID, BGQX) VALUES (1, '永久'), (2, '长期'), (3, '短期');
-- The states and urgencies that the property cards offer; state 3 is a new entry's (086's card page, 003's AddFile).
INSERT INTO State (ID, StateName) VALUES (0, '正常'), (1, '提交'), (2, '审批'), (3, '新建');
-- A process step's rights (003 GetProcessRight): OFR on the mail's attachments (1 add, 2 edit, 3 delete); the writer's 提交 may all.
UPDATE State SET OFR = 3 WHERE StateName = '提交';
-- The steps a process mail's receivers take (330's ProcessControl lists IDs 7 to 90).
INSERT INTO State (ID, StateName, Description) VALUES (7, '审核', '审核文件内容'), (8, '批示', '领导批示'), (9, '阅办', '阅读并办理'),
    (10, '校对', '校对文稿'), (11, '会签', '各部门会签'), (12, '签发', '签发文件'), (13, '归档', '办结归档');
-- 审核 may add and change the attachments (OFR 2), and so keep the mail in the box (171's 存入邮箱).
UPDATE State SET OFR = 2 WHERE StateName = '审核';
INSERT INTO Emergency (ID, Emergency) VALUES (1, '一般'), (2, '急件'), (3, '特急');
-- The types a new file offers (332; ".txt" chosen first).
INSERT INTO filetemplates (Suffix, Description) VALUES ('.txt', '文本'), ('.htm', '网页'), ('.doc', 'Word'), ('.xls', 'Excel');
-- The kinds of attendance (KQJia), named as 104 names them: of a work-time plan (Category 50), of leave (200); 271's
-- month report counts 51, 53, 55, 200 as time off in lieu and 230 as annual leave.
INSERT INTO KQJia (Jia, JiaName, Category) VALUES (50, '正常', 50), (51, '调班加班', 50), (52, '调班补休', 50), (53, '调休', 50), (55, '倒休', 50),
    (200, '休假（补休）', 200), (201, '公假', 200), (202, '工伤假', 200), (203, '事假', 200), (204, '有薪病假', 200), (205, '长病假', 200),
    (220, '婚嫁', 200), (221, '探亲假', 200), (222, '丧假', 200), (223, '产假', 200), (224, '计划生育假', 200), (225, '佳节假', 200), (230, '年假', 200);
-- The hours of a working day (271's month report counts days by them).
INSERT INTO SysPara (SysPara, SysValue, Description) VALUES ('DWhours', '8', '每日工时');
-- The client files' folder (mireMexCMid: 072's top bar, 041, 126 and 003's CMTreeView read it; no page sets it), off
-- until MisClientManage is turned on (269's settings).
INSERT INTO Catalog (PID, Subject, Suffix, Author, FileDate) VALUES (NULL, '客户资料', '#Category', '系统管理员', getdate());
INSERT INTO SysPara (SysPara, SysValue, Description) VALUES ('mireMexCMid', last_insert_rowid(), '客户资料');
-- The portal's gazette (354 GazDefl, on the skin's page Gazette: web/Web/Portal/Gazette.xml names it, CatId 2): its issues, 第…期, go under it.
INSERT INTO Catalog (ID, PID, Subject, Suffix, Author, FileDate) VALUES (2, NULL, '期刊', '#Category', '系统管理员', getdate());
-- The purposes and effects of use (049 PETotal; "其他" last: its text is asked for).
INSERT INTO LPurpose (LPID, LPName) VALUES (1, '查阅资料'), (2, '工作参考'), (3, '编史修志'), (4, '其他');
INSERT INTO LEffect (LEID, LEName) VALUES (1, '满意'), (2, '基本满意'), (3, '不满意'), (4, '其他');
-- The template folders, found by their suffix (GetExec): body texts (070 套用模板), extra fields (214), report formats (141);
-- named as 281 names their kinds.
INSERT INTO Catalog (PID, Subject, Suffix, Author, FileDate) VALUES (NULL, '正文模板', '#FileTpls', '系统管理员', getdate()),
    (NULL, '附加属性模板', '#OtherFieldTpls', '系统管理员', getdate()), (NULL, '打印格式模板', '#RptTpls', '系统管理员', getdate());
-- Where 096's forms (Web/ActionPage.aspx) file what comes in: ManagementDatabase, this database (its file's name); a folder
-- for each kind under the root, 意见反馈 (Other), 在线购买 (Sales), 技术支持 (Tech), and the administrator as the user each goes to.
INSERT INTO Catalog (PID, Subject, Suffix, Author, FileDate) VALUES (NULL, '意见反馈', '#Category', '系统管理员', getdate()),
    (NULL, '在线购买', '#Category', '系统管理员', getdate()), (NULL, '技术支持', '#Category', '系统管理员', getdate());
INSERT INTO SysPara (SysPara, SysValue, Description) VALUES
    ('ManagementOtherPID', (SELECT ID FROM Catalog WHERE PID IS NULL AND Subject = '意见反馈'), '意见反馈'), ('ManagementOtherUID', 10001, '意见反馈'),
    ('ManagementSalesPID', (SELECT ID FROM Catalog WHERE PID IS NULL AND Subject = '在线购买'), '在线购买'), ('ManagementSalesUID', 10001, '在线购买'),
    ('ManagementTechPID', (SELECT ID FROM Catalog WHERE PID IS NULL AND Subject = '技术支持'), '技术支持'), ('ManagementTechUID', 10001, '技术支持'),
    ('ManagementDatabase', (SELECT replace(substr(file, length(rtrim(file, replace(file, '/', ''))) + 1), '.db', '') FROM pragma_database_list WHERE name = 'main'), '数据库');
