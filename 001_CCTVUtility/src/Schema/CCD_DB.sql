-- CCD_DB (CompDB): the company settings that Fill_Global_Setting loads and Save_Setting_Value keeps.
CREATE TABLE tblCompanySetting (
    SettingName NVARCHAR(100) NOT NULL,
    SettingValue NVARCHAR(500),
    SettingType INT,
    CoCode INT,
    YearID INT,
    UserID INT,
    EntryDate DATETIME
)
