-- The HRM database, whose employees the user screen looks up and links to a user.
CREATE DATABASE HRM
GO
CREATE TABLE HRM.dbo.Employees (
    UserId int NOT NULL PRIMARY KEY,
    FullName nvarchar(100) NOT NULL,
    Email varchar(50) NULL,
    SMISID varchar(20) NULL
)
GO
INSERT INTO HRM.dbo.Employees (UserId, FullName, Email) VALUES (1001, 'Nguyen Van An', 'an@example.com');
INSERT INTO HRM.dbo.Employees (UserId, FullName, Email) VALUES (1002, 'Tran Thi Binh', 'binh@example.com');
GO
CREATE PROCEDURE V14_Sel_HRMUser @FullName nvarchar(100)
AS
BEGIN
    SELECT UserId, FullName, Email, SMISID FROM HRM.dbo.Employees
    WHERE FullName LIKE '%' + @FullName + '%'
    ORDER BY FullName
END
GO
