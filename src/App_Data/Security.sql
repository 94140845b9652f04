CREATE TABLE PageVisits (PageName NVARCHAR(100), IP NVARCHAR(50), VisitDate DATETIME);
CREATE TABLE Admins (ID INT IDENTITY(1,1), FullName NVARCHAR(100), UserName NVARCHAR(50), Password NVARCHAR(50));
CREATE TABLE Members (FullName NVARCHAR(100), Email NVARCHAR(100), Password NVARCHAR(50), RegDate DATETIME, Active BIT);
CREATE TABLE BaseInfo (ContactUsEmail NVARCHAR(100), ContactDisplay NVARCHAR(100), ContactUsPass NVARCHAR(50), ForgottenPasswordSubject NVARCHAR(200));
INSERT INTO BaseInfo VALUES ('contact@localhost', 'Security', 'secret', 'Your account info');
GO
CREATE PROCEDURE UserLogin @UserName NVARCHAR(50) AS
SELECT * FROM Admins WHERE UserName = @UserName
