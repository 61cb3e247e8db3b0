-- Framework tables of the web screens: the menu tree (up, top, child menu and the Get It jump),
-- the caption and message resources, and the rights of the seed user to each menu.
-- MnuType M = a menu page (its link is opened as it is), S = a screen (opened with ?ACR=&MID=&SCR=&MPT=).
-- ScrAcronym is the code typed into Get It; ScrType EV or N opens a jump that names a mode in a new window, S in place.
CREATE TABLE FRW_tMenu (
    MId varchar(20) NOT NULL PRIMARY KEY,
    ScrId varchar(20) NOT NULL,
    MenuName nvarchar(100) NOT NULL,
    MenuPath varchar(200) NOT NULL,
    AccessRights varchar(20) NOT NULL DEFAULT (''),
    link varchar(200) NOT NULL,
    MnuType varchar(2) NOT NULL,
    parent varchar(20) NULL,
    ScrAcronym varchar(20) NOT NULL,
    ScrType varchar(2) NOT NULL DEFAULT ('S'),
    MenuOrder int NOT NULL DEFAULT (0)
)
GO
-- Kind CAPTION (Key = <MID>_<control key>) or MSG (Key = message number); LangId EN is the fallback language.
CREATE TABLE FRW_tResource (
    ResKey varchar(60) NOT NULL,
    ResKind varchar(10) NOT NULL,
    LangId varchar(10) NOT NULL,
    ResValue nvarchar(500) NOT NULL,
    PRIMARY KEY (ResKey, ResKind, LangId)
)
GO
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('SAM', 'SAM', 'System Administration', 'SAM', '', '/UI_login.aspx', 'M', NULL, 'SAM', 'M', 0);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('BRENT', 'BRENT', 'Branch Entity', 'SAM>Branch Entity', 'NMDVFCARLZPHGUE', '/UL_BranchEntity_Add.aspx', 'S', 'SAM', 'BRENT', 'S', 1);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('BOENT', 'BOENT', 'Business Operations', 'SAM>Business Operations', 'NMDVFCARLZPHGUE', '/UL_BusinessOperationsEntity_Add.aspx', 'S', 'SAM', 'BOENT', 'S', 2);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('CHGBO', 'CHGBO', 'Charge Operation Link', 'SAM>Charge Operation Link', 'NMDVFCARLZPHGUE', '/UL_ChrgBOLnk_Add.aspx', 'S', 'SAM', 'CHGBO', 'S', 3);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('FMARK', 'FMARK', 'F Marking', 'SAM>F Marking', 'NMDVFCARLZPHGUE', '/UL_FMarking_Add.aspx', 'S', 'SAM', 'FMARK', 'S', 4);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('BRLNK', 'BRLNK', 'Business Rule Link', 'SAM>Business Rule Link', 'NMDVFCARLZPHGUE', '/UL_FRWBusnsRuleLink_Add.aspx', 'S', 'SAM', 'BRLNK', 'S', 5);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('BRULE', 'BRULE', 'Business Rules', 'SAM>Business Rules', 'NMDVFCARLZPHGUE', '/UL_FRWBusnsRulesEnt_Add.aspx', 'S', 'SAM', 'BRULE', 'S', 6);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('SEQCR', 'SEQCR', 'Sequence Creator', 'SAM>Sequence Creator', 'NMDVFCARLZPHGUE', '/UL_SAMSequenceCreator_Add.aspx', 'S', 'SAM', 'SEQCR', 'S', 7);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('SCRTR', 'SCRTR', 'Screen Time Restriction', 'SAM>Screen Time Restriction', 'NMDVFCARLZPHGUE', '/UL_SAM_sScreenTimeRstrct_Add.aspx', 'S', 'SAM', 'SCRTR', 'S', 8);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('UIMAP', 'UIMAP', 'UI Mapping', 'SAM>UI Mapping', 'NMDVFCARLZPHGUE', '/UL_UIMapping_Add.aspx', 'S', 'SAM', 'UIMAP', 'S', 9);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('ULBLK', 'ULBLK', 'User Leave Block', 'SAM>User Leave Block', 'NMDVFCARLZPHGUE', '/UL_UserLeaveBlock_Add.aspx', 'S', 'SAM', 'ULBLK', 'S', 10);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('ULUBK', 'ULUBK', 'User Leave Unblock', 'SAM>User Leave Unblock', 'NMDVFCARLZPHGUE', '/UL_UserLeaveUnBlock_Add.aspx', 'S', 'SAM', 'ULUBK', 'S', 11);
INSERT INTO FRW_tMenu (MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType, parent, ScrAcronym, ScrType, MenuOrder) VALUES ('UTRST', 'UTRST', 'User Time Restriction', 'SAM>User Time Restriction', 'NMDVFCARLZPHGUE', '/UL_UserTimeRestriction_Add.aspx', 'S', 'SAM', 'UTRST', 'S', 12);
GO
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('P038', 'MSG', 'EN', ' Do You Want to Continue? ');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('P039', 'MSG', 'EN', ' Do You Want to Open the Child Screens? ');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('BRENT_PGCaption', 'CAPTION', 'EN', 'Branch Entity');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('BOENT_PGCaption', 'CAPTION', 'EN', 'Business Operations');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('CHGBO_PGCaption', 'CAPTION', 'EN', 'Charge Operation Link');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('FMARK_PGCaption', 'CAPTION', 'EN', 'F Marking');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('BRLNK_PGCaption', 'CAPTION', 'EN', 'Business Rule Link');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('BRULE_PGCaption', 'CAPTION', 'EN', 'Business Rules');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('SEQCR_PGCaption', 'CAPTION', 'EN', 'Sequence Creator');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('SCRTR_PGCaption', 'CAPTION', 'EN', 'Screen Time Restriction');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('UIMAP_PGCaption', 'CAPTION', 'EN', 'UI Mapping');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('ULBLK_PGCaption', 'CAPTION', 'EN', 'User Leave Block');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('ULUBK_PGCaption', 'CAPTION', 'EN', 'User Leave Unblock');
INSERT INTO FRW_tResource (ResKey, ResKind, LangId, ResValue) VALUES ('UTRST_PGCaption', 'CAPTION', 'EN', 'User Time Restriction');
GO
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('SAM', NULL, 'System Administration', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('BRENT', 'SAM', 'Branch Entity', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('BOENT', 'SAM', 'Business Operations', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('CHGBO', 'SAM', 'Charge Operation Link', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('FMARK', 'SAM', 'F Marking', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('BRLNK', 'SAM', 'Business Rule Link', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('BRULE', 'SAM', 'Business Rules', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('SEQCR', 'SAM', 'Sequence Creator', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('SCRTR', 'SAM', 'Screen Time Restriction', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('UIMAP', 'SAM', 'UI Mapping', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('ULBLK', 'SAM', 'User Leave Block', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('ULUBK', 'SAM', 'User Leave Unblock', 0, 0, 1);
INSERT INTO SysRight (RightId, ParentRight, RightDescription, IsDefault, V14, IsMenu) VALUES ('UTRST', 'SAM', 'User Time Restriction', 0, 0, 1);
GO
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'SAM');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'BRENT');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'BOENT');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'CHGBO');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'FMARK');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'BRLNK');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'BRULE');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'SEQCR');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'SCRTR');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'UIMAP');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'ULBLK');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'ULUBK');
INSERT INTO SysUserRight (UserId, RightId) VALUES ('admin', 'UTRST');
GO
