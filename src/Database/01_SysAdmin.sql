-- Tables, view, procedures and first rows of the SysAdmin and RALNEZO libraries.
CREATE TABLE SysUser (
    UserId varchar(20) NOT NULL PRIMARY KEY,
    UserName nvarchar(50) NULL,
    UserPos nvarchar(100) NULL,
    MobileNumber varchar(10) NULL,
    UserPwd varchar(20) NULL,
    Status bit NOT NULL DEFAULT (1),
    IsOuterSAGS bit NULL,
    Email varchar(20) NULL,
    BaseStation varchar(3) NULL
)
GO
CREATE TABLE SysGroup (
    GroupId varchar(20) NOT NULL PRIMARY KEY,
    GroupName nvarchar(50) NULL,
    Status bit NOT NULL DEFAULT (1),
    Hotline varchar(50) NULL
)
GO
CREATE TABLE SysGroupUser (
    GroupId varchar(20) NOT NULL,
    UserId varchar(20) NOT NULL,
    PRIMARY KEY (GroupId, UserId)
)
GO
CREATE TABLE SysRight (
    RightId varchar(30) NOT NULL PRIMARY KEY,
    ParentRight varchar(30) NULL,
    RightDescription varchar(50) NULL,
    IsDefault bit NOT NULL DEFAULT (0),
    V14 bit NULL,
    IsMenu bit NULL
)
GO
CREATE TABLE SysUserRight (
    UserId varchar(20) NOT NULL,
    RightId varchar(30) NOT NULL,
    PRIMARY KEY (UserId, RightId)
)
GO
CREATE TABLE SysGroupRight (
    GroupId varchar(20) NOT NULL,
    RightId varchar(30) NOT NULL,
    PRIMARY KEY (GroupId, RightId)
)
GO
CREATE TABLE Privilege (
    PrivilegeId varchar(20) NOT NULL PRIMARY KEY,
    Apply varchar(50) NULL,
    Description nvarchar(100) NULL,
    Status varchar(2) NULL,
    V14 bit NULL
)
GO
CREATE TABLE UserPrivilege (
    UserPrivilegeId int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    UserId varchar(20) NOT NULL,
    PrivilegeId varchar(20) NOT NULL
)
GO
CREATE TABLE GroupPrivilege (
    GroupPrivilegeId int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    GroupId varchar(20) NOT NULL,
    PrivilegeId varchar(20) NOT NULL
)
GO
CREATE TABLE Service (
    ServiceId int NOT NULL PRIMARY KEY,
    ServiceName nvarchar(100) NULL,
    ServiceKind varchar(50) NULL,
    Status varchar(3) NULL,
    [Order] int NULL
)
GO
CREATE TABLE SysUserService (
    UserId varchar(20) NOT NULL,
    ServiceId int NOT NULL,
    PRIMARY KEY (UserId, ServiceId)
)
GO
CREATE TABLE SysGroupService (
    GroupId varchar(20) NOT NULL,
    ServiceId int NOT NULL,
    PRIMARY KEY (GroupId, ServiceId)
)
GO
CREATE TABLE CarrierAccess (
    UserOrGroupId varchar(20) NOT NULL,
    Carrier varchar(10) NOT NULL,
    PRIMARY KEY (UserOrGroupId, Carrier)
)
GO
CREATE TABLE TaskAssignAllow (
    GroupId varchar(20) NOT NULL,
    UserId varchar(20) NOT NULL,
    PRIMARY KEY (GroupId, UserId)
)
GO
CREATE TABLE SysDynamic (
    DataKey varchar(10) NOT NULL PRIMARY KEY,
    DataName nvarchar(50) NULL,
    DataValue nvarchar(50) NULL,
    DefaultValue nvarchar(50) NULL
)
GO
CREATE TABLE SysValues (
    ValueId int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Field varchar(20) NOT NULL,
    RefControl varchar(20) NULL,
    AssignValue varchar(20) NULL,
    UserId varchar(20) NOT NULL DEFAULT ('')
)
GO
CREATE TABLE SysTable (
    TableAlias varchar(50) NOT NULL PRIMARY KEY,
    TableName varchar(50) NULL,
    CanModify bit NOT NULL DEFAULT (0)
)
GO
CREATE TABLE SysReport (
    ReportId varchar(3) NOT NULL PRIMARY KEY,
    ReportTitle varchar(100) NULL,
    ReportFile varchar(30) NULL,
    ProcedureName varchar(50) NULL,
    Status char(2) NULL
)
GO
CREATE TABLE Log (
    LogId int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    DateTime datetime NOT NULL,
    Project varchar(50) NULL,
    UserId varchar(20) NULL,
    Form varchar(100) NULL,
    Method varchar(100) NULL,
    Content nvarchar(4000) NULL
)
GO
CREATE TABLE SysData (
    Kind varchar(3) NOT NULL,
    Para varchar(100) NOT NULL DEFAULT (''),
    Code varchar(20) NOT NULL,
    Description nvarchar(100) NULL,
    PRIMARY KEY (Kind, Para, Code)
)
GO
CREATE TABLE SysTask (
    TaskId varchar(10) NOT NULL PRIMARY KEY,
    TaskName varchar(20) NULL
)
GO
CREATE TABLE SysUserTask (
    UserId varchar(20) NOT NULL,
    TaskId varchar(10) NOT NULL,
    PRIMARY KEY (UserId, TaskId)
)
GO
CREATE VIEW vwGroupUser AS
SELECT gu.GroupId, g.GroupName, gu.UserId, u.UserName
FROM SysGroupUser gu
JOIN SysGroup g ON g.GroupId = gu.GroupId
JOIN SysUser u ON u.UserId = gu.UserId
GO
CREATE PROCEDURE Sel_SysUserByUserId @UserId varchar(20), @Mode varchar(1) = NULL
AS
BEGIN
    SELECT * FROM SysUser WHERE UserId = @UserId
END
GO
CREATE PROCEDURE Del_SysUser @UserId varchar(20)
AS
BEGIN
    DELETE FROM SysGroupUser WHERE UserId = @UserId;
    DELETE FROM SysUserRight WHERE UserId = @UserId;
    DELETE FROM SysUser WHERE UserId = @UserId;
END
GO
CREATE PROCEDURE UserRightManagement @UserId varchar(20), @RightId varchar(30)
AS
BEGIN
    SELECT ur.UserId, ur.RightId FROM SysUserRight ur
    WHERE ur.UserId = @UserId AND ur.RightId = @RightId
    UNION
    SELECT gu.UserId, gr.RightId FROM SysGroupUser gu
    JOIN SysGroupRight gr ON gr.GroupId = gu.GroupId
    WHERE gu.UserId = @UserId AND gr.RightId = @RightId
END
GO
CREATE PROCEDURE Sel_DepartmentByTree @UserId varchar(20), @Mode int = 0
AS
BEGIN
    SELECT g.GroupId, g.GroupName, g.Status FROM SysGroupUser gu
    JOIN SysGroup g ON g.GroupId = gu.GroupId
    WHERE gu.UserId = @UserId
END
GO
CREATE PROCEDURE Sel_UserInGroup @GroupId varchar(20), @DepartmentId int = 0
AS
BEGIN
    SELECT * FROM vwGroupUser WHERE GroupId = @GroupId
END
GO
CREATE PROCEDURE Ins_TaskAssignAllow @GroupId varchar(20), @strUserIds varchar(8000)
AS
BEGIN
    DELETE FROM TaskAssignAllow WHERE GroupId = @GroupId;
    INSERT INTO TaskAssignAllow (GroupId, UserId)
    SELECT @GroupId, UserId FROM SysUser WHERE ',' + @strUserIds + ',' LIKE '%,' + UserId + ',%';
END
GO
CREATE PROCEDURE Ins_UserPrivilege @UserId varchar(20), @PrivilegeId varchar(20)
AS
BEGIN
    INSERT INTO UserPrivilege (UserId, PrivilegeId) VALUES (@UserId, @PrivilegeId)
END
GO
CREATE PROCEDURE Ins_GroupPrivilege @GroupId varchar(20), @PrivilegeId varchar(20)
AS
BEGIN
    INSERT INTO GroupPrivilege (GroupId, PrivilegeId) VALUES (@GroupId, @PrivilegeId)
END
GO
CREATE PROCEDURE Sel_SysUserService @UserId varchar(20)
AS
BEGIN
    SELECT us.UserId, s.ServiceId, s.ServiceName, s.ServiceKind, s.Status FROM SysUserService us
    JOIN Service s ON s.ServiceId = us.ServiceId
    WHERE us.UserId = @UserId
END
GO
CREATE PROCEDURE Ins_SysUserService @UserId varchar(20), @ServiceId int
AS
BEGIN
    INSERT INTO SysUserService (UserId, ServiceId) VALUES (@UserId, @ServiceId)
END
GO
CREATE PROCEDURE Sel_SysGroupService @GroupId varchar(20)
AS
BEGIN
    SELECT gs.GroupId, s.ServiceId, s.ServiceName, s.ServiceKind, s.Status FROM SysGroupService gs
    JOIN Service s ON s.ServiceId = gs.ServiceId
    WHERE gs.GroupId = @GroupId
END
GO
CREATE PROCEDURE Ins_SysGroupService @GroupId varchar(20), @ServiceId int
AS
BEGIN
    INSERT INTO SysGroupService (GroupId, ServiceId) VALUES (@GroupId, @ServiceId)
END
GO
CREATE PROCEDURE GetData @Kind varchar(3), @Para char(100) = ''
AS
BEGIN
    SELECT Code, Description FROM SysData
    WHERE Kind = @Kind AND (RTRIM(@Para) = '' OR Para = RTRIM(@Para))
    ORDER BY Code
END
GO
INSERT INTO SysUser (UserId, UserName, UserPos, MobileNumber, UserPwd, Status, IsOuterSAGS, Email, BaseStation)
VALUES ('admin', 'Administrator', 'Administrator', '', 'admin', 1, 0, '', 'HO')
GO
INSERT INTO SysGroup (GroupId, GroupName, Status, Hotline) VALUES ('ADMIN', 'Administrators', 1, '')
GO
INSERT INTO SysGroupUser (GroupId, UserId) VALUES ('ADMIN', 'admin')
GO
INSERT INTO Privilege (PrivilegeId, Apply, Description, Status, V14) VALUES ('PRINT', 'Report', 'Print reports', 'A', 1);
INSERT INTO Privilege (PrivilegeId, Apply, Description, Status, V14) VALUES ('EXPORT', 'Report', 'Export data', 'A', 0);
GO
INSERT INTO Service (ServiceId, ServiceName, ServiceKind, Status, [Order]) VALUES (1, 'Handling charge', 'Service Charge', 'A', 1);
INSERT INTO Service (ServiceId, ServiceName, ServiceKind, Status, [Order]) VALUES (2, 'Storage charge', 'Service Charge', 'A', 2);
INSERT INTO Service (ServiceId, ServiceName, ServiceKind, Status, [Order]) VALUES (3, 'Old charge', 'Service Charge', 'XX', 3);
GO
