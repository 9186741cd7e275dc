-- WehingDB (MainDB and CompDB of UsrRegister): user rights, slips with their ticket numbers, keys.
CREATE TABLE tblUserRight (
    UsrRightUsrCode INT NOT NULL,
    FormKey INT NOT NULL,
    RightAdd BIT,
    RightEdit BIT,
    RightDelete BIT,
    RightView BIT
);
CREATE TABLE tblSlip (
    Ticket_No INTEGER PRIMARY KEY AUTOINCREMENT,
    CoCode INT,
    YearID INT,
    UserID INT,
    EntryDate DATETIME
);
CREATE TABLE tblKey (
    iKey INT NOT NULL
);
INSERT INTO tblKey (iKey) VALUES (0)
GO
-- Adds a slip and returns its ticket number (Get_Max_Slip_Ticket_No).
CREATE PROCEDURE Get_Max_Ticket_No @pCoCode NVARCHAR(50), @pYearID NVARCHAR(50), @pUserID NVARCHAR(50), @pTicket_No INT OUTPUT AS
INSERT INTO tblSlip (CoCode, YearID, UserID, EntryDate) VALUES (@pCoCode, @pYearID, @pUserID, date('now', 'localtime'));
SELECT last_insert_rowid() AS pTicket_No
GO
-- The next ticket number: one past the highest slip's (GetMax_Ticket_No).
CREATE PROCEDURE GetTicket_No @Val INT OUTPUT AS
SELECT IFNULL(MAX(Ticket_No), 0) + 1 AS Val FROM tblSlip
GO
-- The next key, kept in tblKey (GetKey("GetKey")).
CREATE PROCEDURE GetKey @Val INT OUTPUT AS
UPDATE tblKey SET iKey = iKey + 1;
SELECT iKey AS Val FROM tblKey
