-- Schema of the family database FBDB (the template beside the add-in: bin/FBDB.db and
-- bin/FBDB<revit version>.db are made from this file by the build, see Directory.Build.targets).
-- Tables and columns as ../shared/SCHEMA.md lists them. The tables FBR2 also creates in its cache
-- (SharedCode.vb copyToCache, ExtApp.vb createAltPathTableToDB) keep its definitions; Settings has
-- the further columns the parts read. IDs are GUID text, flags the texts 'True'/'False'.

-- The library itself.
CREATE TABLE IF NOT EXISTS [Family] ([Id] bigint NULL, [FamilyID] nchar(100) NOT NULL, [FamilyName] nchar(100) NULL, [FamilyPath] nchar(255) NULL, [FamilyCat] nchar(100) NULL, [FamilyDate] nchar(100) NULL, [Status] nchar(100) NULL, [Version] nchar(100) NULL, [Image] blob NULL, [ImageDate] nchar(100) NULL, [NonRFAID] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_Family] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [FamilyTypes] ([Id] bigint NULL, [TypeID] nchar(100) NOT NULL, [FamilyID] nchar(100) NOT NULL, [TypeName] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_FamilyTypes] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [Parameters] ([Id] bigint NULL, [parmID] nchar(100) NOT NULL, [typeID] nchar(100) NULL, [familyID] nchar(100) NULL, [parmName] nchar(100) NULL, [parmUnit] nchar(100) NULL, [parmType] nchar(100) NULL, [parmValue] nchar(255) NULL, CONSTRAINT [sqlite_master_PK_Parameters] PRIMARY KEY ([Id]));
-- Collections (tabs) of a group, in TabOrder; the families and folders in them.
CREATE TABLE IF NOT EXISTS [Tabs] ([Id] bigint NULL, [TabID] nchar(100) NOT NULL, [TabName] nchar(100) NULL, [TabGroupID] nchar(100) NULL, [TabOrder] bigint NULL, CONSTRAINT [sqlite_master_PK_Tabs] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [TabItems] ([Id] bigint NULL, [TabID] nchar(100) NOT NULL, [FamilyID] nchar(100) NOT NULL, [Live] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_TabItems] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [SubFolders] ([Id] bigint NULL, [SubFolderID] nchar(100) NOT NULL, [TabID] nchar(100) NULL, [ParantID] nchar(100) NULL, [SubFolderPath] nchar(255) NULL, [SubFolderName] nchar(100) NULL, [Live] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_SubFolders] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [SubFolderItems] ([Id] bigint NULL, [SubFolderID] nchar(100) NOT NULL, [FamilyID] nchar(100) NOT NULL, [Live] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_SubFolderItems] PRIMARY KEY ([Id]));
-- Groups of collections, nested by GroupPar; user groups and their members.
CREATE TABLE IF NOT EXISTS [Groups] ([Id] bigint NULL, [GroupID] nchar(100) NOT NULL, [GroupName] nchar(100) NULL, [GroupPar] nchar(100) NULL, [GroupOrder] bigint NULL, [GroupUser] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_Groups] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [UserGroupItems] ([Id] bigint NULL, [UserGroupItemsID] nchar(100) NOT NULL, [UserID] nchar(100) NOT NULL, [UserGroupID] nchar(100) NOT NULL, [UserGroupOrder] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_UserGroupItems] PRIMARY KEY ([Id]));
-- The manager adds user groups without ColMetricImp: they start as 'Both'.
CREATE TABLE IF NOT EXISTS [UserGroups] ([Id] bigint NULL, [UserGroupID] nchar(100) NOT NULL, [UserGroupName] nchar(100) NOT NULL, [UserGroupOrder] nchar(100) NOT NULL, [ColMetricImp] nchar(100) NOT NULL DEFAULT 'Both', CONSTRAINT [sqlite_master_PK_UserGroups] PRIMARY KEY ([Id]));

-- Users, their settings and activity (as in SharedCode.vb).
CREATE TABLE IF NOT EXISTS [Activity] ([Id] bigint NULL , [ActivityID] nchar(100) NOT NULL , [UserID] nchar(100) NOT NULL , [Date] nchar(100) NOT NULL , [ProjectName] nchar(100) NULL , [ActivityType] nchar(100) NOT NULL , [FamilyID] nchar(100) NULL , [FamilyTypeID] nchar(100) NULL , [Col1] nchar(100) NULL , [Col2] nchar(100) NULL , [Col3] nchar(100) NULL , [Col4] nchar(100) NULL , [Col5] nchar(100) NULL , CONSTRAINT [sqlite_master_PK_Activity] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [userSettings] ([Id] bigint NULL, [userID] nchar(100) NULL, [tabOrentation] nchar(100) NULL, [tabSelColour] nchar(100) NULL, [txtColour] nchar(100) NULL, [iconSize] nchar(100) NULL, [ShowFavTab] nchar(100) NULL, [prevSelGroup] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_userSettings] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [SearchData] ([Id] bigint NULL, [UserName] nchar(100) NOT NULL, [SearchString] nchar(100) NOT NULL, [SearchID] nchar(100) NULL, [Date] nchar(100) NULL, CONSTRAINT [sqlite_master_PK_SearchData] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [Rating] ([Id] bigint NULL, [FamilyID] nchar(100) NOT NULL, [UserName] nchar(100) NOT NULL, [Rating] int NOT NULL, CONSTRAINT [sqlite_master_PK_Rating] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [Tags] ([Id] bigint NULL, [FamilyID] nchar(100) NOT NULL, [Tag] nchar(100) NOT NULL, [TagID] nchar(100) NOT NULL, [UserName] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_Tags] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [Users] ([Id] bigint NULL, [UserID] nchar(100) NOT NULL, [UserName] nchar(100) NOT NULL, [UserType] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_Users] PRIMARY KEY ([Id]));
CREATE TABLE IF NOT EXISTS [Favourites] ([Id] bigint NULL, [FamilyID] nchar(100) NOT NULL, [UserName] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_Favourites] PRIMARY KEY ([Id]));
-- Alternative library paths (as in ExtApp.vb).
CREATE TABLE IF NOT EXISTS [AltPaths] ([Id] bigint NULL , [AltPathID] nchar(100) NOT NULL , [AltPathStr] nchar(100) NOT NULL, CONSTRAINT [sqlite_master_PK_AltPaths] PRIMARY KEY ([Id]));

-- One row of global settings, updated without WHERE. Col4 start tab / analytics flag, Col5
-- inactive minutes (floating licence), Col6 licence-file threshold %, Col7 database datestamp,
-- Col8 analytics on/off, Col9 read thumbnails from files.
CREATE TABLE IF NOT EXISTS [Settings] ([Id] bigint NULL, [DBPath] nchar(100) NOT NULL, [ShowFavTab] nchar(100) NOT NULL, [ShowFamCount] nchar(100) NOT NULL, [LimitSearchResults] nchar(100) NOT NULL, [DefaultNewUserType] nchar(100) NOT NULL, [DBVersion] nchar(100) NOT NULL, [ShowRevitVerIcon] nchar(100) NOT NULL, [ShowLiveIcon] nchar(100) NOT NULL, [ShowRefreshIcon] nchar(100) NOT NULL, [Col1] nchar(100) NULL, [Col2] nchar(100) NULL, [Col3] nchar(100) NULL, [Col4] nchar(100) NULL, [Col5] nchar(100) NULL, [Col6] nchar(100) NULL, [Col7] nchar(100) NULL, [Col8] nchar(100) NULL, [Col9] nchar(100) NULL, [ActivationKey] nchar(100) NULL, [ExpiryDate] nchar(100) NULL, [RegisteredCompany] nchar(100) NULL, [FloatingXMLLocation] nchar(255) NULL, CONSTRAINT [sqlite_master_PK_Settings] PRIMARY KEY ([Id]));
INSERT INTO [Settings] ([DBPath],[ShowFavTab],[ShowFamCount],[LimitSearchResults],[DefaultNewUserType],[DBVersion],[ShowRevitVerIcon],[ShowLiveIcon],[ShowRefreshIcon],[Col1],[Col2],[Col3],[Col4],[Col5],[Col6],[Col7],[Col8],[Col9],[ActivationKey],[ExpiryDate],[RegisteredCompany],[FloatingXMLLocation])
  VALUES('', 'True', 'True', '100', 'Admin', '2017-01-27', 'True', 'True', 'True', '', '', '', 'False', '30', '80', '', 'False', 'False', '', '', '', '');
