CREATE TABLE SystemSettings (
  BuildNo VARCHAR(20) NOT NULL, Version VARCHAR(20) NOT NULL, SiteURL VARCHAR(255) NOT NULL,
  PageTitle VARCHAR(255) NOT NULL, DialogTitle VARCHAR(255) NOT NULL, DialogLogoFileName VARCHAR(255) NOT NULL DEFAULT '',
  BruteForceAttempts INT NOT NULL, TempPinCodeLength INT NOT NULL, TempPinCodeExpires INT NOT NULL,
  MailServer VARCHAR(255) NOT NULL DEFAULT '', MailServerPort INT NOT NULL, MailTLS BOOL NOT NULL,
  MB_SendViaMB BOOL NOT NULL, MB_SMTPAddress VARCHAR(255) NOT NULL, MB_DomainName VARCHAR(255) NOT NULL DEFAULT '',
  MB_UserName VARCHAR(255) NOT NULL DEFAULT '', MB_Password VARCHAR(255) NOT NULL DEFAULT ''
);
INSERT INTO SystemSettings (BuildNo, Version, SiteURL, PageTitle, DialogTitle, BruteForceAttempts, TempPinCodeLength, TempPinCodeExpires,
  MailServer, MailServerPort, MailTLS, MB_SendViaMB, MB_SMTPAddress)
VALUES ('1', '1.0', 'http://127.0.0.1:8080/', 'Security - Temporary Pin Code', 'Temporary Pin Code Login', 3, 6, 5,
  '127.0.0.1', 2525, FALSE, FALSE, 'security@localhost');

CREATE TABLE Users (
  UserID VARCHAR(100) NOT NULL PRIMARY KEY, TempPinCodeEmailAddress VARCHAR(255) NOT NULL DEFAULT '', LastLoginDate DATETIME NULL
);
INSERT INTO Users (UserID, TempPinCodeEmailAddress) VALUES ('alice', 'alice@example.com'), ('bob', ''), ('carol', 'carol@@example');

CREATE TABLE Auditing (
  AuditID INT AUTO_INCREMENT PRIMARY KEY, Activity VARCHAR(100) NOT NULL, Description TEXT NOT NULL,
  PasswordListID INT NOT NULL, PasswordID INT NOT NULL, UserID VARCHAR(100) NULL, IPAddress VARCHAR(50) NOT NULL, AuditDate DATETIME NOT NULL
);

CREATE TABLE DebugInfo (
  DebugID INT AUTO_INCREMENT PRIMARY KEY, Title VARCHAR(255) NOT NULL, Detail TEXT NOT NULL, Type VARCHAR(50) NOT NULL, DebugDate DATETIME NOT NULL
);
