-- Tables of the MCU database (IxriMex and FRClient). Run by IxriMex's ExecuteSql("mcu"):
-- batches are split on GO followed by CRLF, so this file keeps CRLF line ends.
CREATE TABLE FR_M_User (
    UserName nvarchar(50) NOT NULL PRIMARY KEY,
    Pwd nvarchar(50) NULL
)
GO
CREATE TABLE FR_M_McList (
    GId int NOT NULL DEFAULT 0,
    GName nvarchar(50) NULL,
    MID int NOT NULL PRIMARY KEY,
    nAddr int NOT NULL DEFAULT -1,
    DT datetime NULL,
    SN nvarchar(20) NULL,
    Place nvarchar(100) NULL,
    TableName nvarchar(50) NULL,
    Del bit NOT NULL DEFAULT 0,
    AutoUp bit NOT NULL DEFAULT 1,
    UserName nvarchar(50) NULL
)
GO
CREATE TABLE FR_M_McList2 (
    MID int NOT NULL PRIMARY KEY,
    GId int NOT NULL DEFAULT 0,
    Tel nvarchar(50) NULL,
    sdt datetime NULL,
    edt datetime NULL
)
GO
CREATE TABLE FR_M_EmpList (
    MID int NOT NULL,
    Card nvarchar(20) NOT NULL,
    Name nvarchar(50) NULL,
    PG0 smallint NOT NULL DEFAULT 0,
    PG1 smallint NOT NULL DEFAULT 0,
    msg smallint NOT NULL DEFAULT 0,
    spid smallint NOT NULL DEFAULT 0,
    UpType smallint NOT NULL DEFAULT 0,
    AutoUp bit NOT NULL DEFAULT 1,
    UpDT datetime NULL,
    Remark nvarchar(100) NULL,
    PRIMARY KEY (MID, Card)
)
GO
CREATE TABLE FR_M_Group (
    MID int NOT NULL,
    Id smallint NOT NULL,
    Sun smallint NOT NULL DEFAULT 0,
    Mon smallint NOT NULL DEFAULT 0,
    Tue smallint NOT NULL DEFAULT 0,
    Wed smallint NOT NULL DEFAULT 0,
    Thu smallint NOT NULL DEFAULT 0,
    Fri smallint NOT NULL DEFAULT 0,
    Sat smallint NOT NULL DEFAULT 0,
    HD1 smallint NOT NULL DEFAULT 0,
    HD2 smallint NOT NULL DEFAULT 0,
    HD3 smallint NOT NULL DEFAULT 0,
    HD4 smallint NOT NULL DEFAULT 0,
    HD5 smallint NOT NULL DEFAULT 0,
    HD6 smallint NOT NULL DEFAULT 0,
    HD7 smallint NOT NULL DEFAULT 0,
    HD8 smallint NOT NULL DEFAULT 0,
    AutoUp bit NOT NULL DEFAULT 1,
    UpDT datetime NULL,
    Remark nvarchar(100) NULL,
    PRIMARY KEY (MID, Id)
)
GO
CREATE TABLE FR_M_TZone (
    MID int NOT NULL,
    Id smallint NOT NULL,
    tz1 smallint NOT NULL DEFAULT 0,
    tz2 smallint NOT NULL DEFAULT 0,
    tz3 smallint NOT NULL DEFAULT 0,
    tz4 smallint NOT NULL DEFAULT 0,
    AutoUp bit NOT NULL DEFAULT 1,
    UpDT datetime NULL,
    Remark nvarchar(100) NULL,
    PRIMARY KEY (MID, Id)
)
GO
CREATE TABLE FR_M_DTime (
    MID int NOT NULL,
    Id smallint NOT NULL,
    TimeA nvarchar(8) NULL,
    TimeB nvarchar(8) NULL,
    AutoUp bit NOT NULL DEFAULT 1,
    UpDT datetime NULL,
    Remark nvarchar(100) NULL,
    PRIMARY KEY (MID, Id)
)
GO
CREATE TABLE FR_M_Holiday (
    MID int NOT NULL,
    Id smallint NOT NULL,
    HDate datetime NULL,
    HType smallint NOT NULL DEFAULT 0,
    AutoUp bit NOT NULL DEFAULT 1,
    UpDT datetime NULL,
    Remark nvarchar(100) NULL,
    PRIMARY KEY (MID, Id)
)
GO
CREATE TABLE FR_M_Message (
    MID int NOT NULL,
    Id smallint NOT NULL,
    TimeA nvarchar(8) NULL,
    TimeB nvarchar(8) NULL,
    Mode smallint NOT NULL DEFAULT 0,
    bNext bit NOT NULL DEFAULT 0,
    Week nvarchar(7) NULL,
    Text nvarchar(200) NULL,
    AutoUp bit NOT NULL DEFAULT 1,
    UpDT datetime NULL,
    Remark nvarchar(100) NULL,
    PRIMARY KEY (MID, Id)
)
GO
CREATE TABLE FR_M_Setting (
    MID int NOT NULL PRIMARY KEY,
    EnrolMode smallint NOT NULL DEFAULT 8,
    Control_In1 tinyint NOT NULL DEFAULT 0,
    Control_In2 tinyint NOT NULL DEFAULT 0,
    Control_Out1 tinyint NOT NULL DEFAULT 0,
    Control_Out2 tinyint NOT NULL DEFAULT 0,
    DoorTime smallint NOT NULL DEFAULT 0,
    Backlit smallint NOT NULL DEFAULT 0,
    Volume smallint NOT NULL DEFAULT 0,
    Timeju smallint NOT NULL DEFAULT 0,
    Reboot bit NOT NULL DEFAULT 1,
    AutoUp bit NOT NULL DEFAULT 1,
    UpDT datetime NULL,
    Remark nvarchar(100) NULL
)
GO
CREATE TABLE FR_M_Ring (
    MID int NOT NULL,
    Id smallint NOT NULL,
    RingT nvarchar(8) NULL,
    RingL smallint NOT NULL DEFAULT 0,
    Week nvarchar(7) NULL,
    AutoUp bit NOT NULL DEFAULT 1,
    UpDT datetime NULL,
    Remark nvarchar(100) NULL,
    PRIMARY KEY (MID, Id)
)
GO
CREATE TABLE FR_M_Emp_T (
    MID int NOT NULL,
    Card nvarchar(20) NOT NULL,
    UpType smallint NOT NULL DEFAULT 1,
    Da nvarchar(50) NULL,
    UpDT datetime NULL
)
GO
CREATE TABLE FR_M_Emp_0 (
    MID int NOT NULL DEFAULT 0,
    Card nvarchar(20) NOT NULL,
    UpType smallint NOT NULL DEFAULT 1,
    Da nvarchar(50) NULL
)
GO
CREATE TABLE EmpList_0 (
    MID int NOT NULL,
    Card nvarchar(20) NOT NULL,
    Name nvarchar(50) NULL
)
GO
CREATE TABLE FR_M_Locat (
    MID int NOT NULL,
    DT datetime NULL,
    Location nvarchar(200) NULL
)
GO
CREATE TABLE EmpPicture (
    EmpID nvarchar(20) NOT NULL PRIMARY KEY,
    pic image NULL
)
GO
CREATE TABLE FR_M_Note (
    MID int NOT NULL,
    Card nvarchar(20) NOT NULL,
    DT datetime NOT NULL,
    Tg int NOT NULL DEFAULT 0
)
GO
