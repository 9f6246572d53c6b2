-- Template of a record table: ExecuteSql("FR_M_Note", name) creates table name from FR_M_NoteX.
CREATE TABLE FR_M_NoteX (
    MID int NOT NULL,
    Card nvarchar(20) NOT NULL,
    DT datetime NOT NULL,
    Tg int NOT NULL DEFAULT 0
)
GO
