-- The licence server's database (CONFIG.LicenseConnectionString, CONN_STRING_LICENSE): EVRERA Classes/CLS_LIC_LOCAL
-- (LicenciaValida, SuspendLicense, InsertLic, InsertPaymentInfo, ...). It ships empty: no licence is made here.
-- One batch.

CREATE TABLE Clients (
    R_IdClient     int IDENTITY(1,1) PRIMARY KEY,
    R_IdClientType nvarchar(50) NULL,
    R_ClientCode   nvarchar(50) NULL,
    R_ClientName   nvarchar(200) NULL,
    R_Address      nvarchar(500) NULL,
    R_EmailAddress nvarchar(200) NULL,
    R_Phone        nvarchar(50) NULL,
    R_SponsorCode  nvarchar(50) NULL
);

CREATE TABLE Projects (
    R_IdProject   int IDENTITY(1,1) PRIMARY KEY,
    R_ProjectName nvarchar(200) NULL
);

-- R_Status, R_Type and R_LicenseNueva hold the codes LicenciaValida compares; R_MasterLicense the R_IdLicense of the
-- licence a project licence hangs from; R_Server, R_DatabaseName, R_User and R_Password the project database that
-- keeps the licence's local copy.
CREATE TABLE Licenses (
    R_IdLicense        nvarchar(50) NOT NULL PRIMARY KEY,
    R_Serial           nvarchar(50) NULL,
    R_License          nvarchar(200) NULL,
    R_IdClient         int NULL,
    R_IdClientType     nvarchar(50) NULL,
    R_IdProject        nvarchar(50) NULL,
    R_ProjectName      nvarchar(200) NULL,
    R_CreationDate     datetime NULL,
    R_DueDate          datetime NULL,
    R_MaxProjects      int NULL,
    R_MaxUsers         int NULL,
    R_Status           nvarchar(20) NULL,
    R_LastVerification datetime NULL,
    R_Type             nvarchar(20) NULL,
    R_ObjectId         nvarchar(100) NULL,
    R_LicenseNueva     nvarchar(50) NULL,
    R_MasterLicense    nvarchar(50) NULL,
    R_SecurityCode     nvarchar(100) NULL,
    R_Email            nvarchar(200) NULL,
    R_EmailRecovery    nvarchar(200) NULL,
    R_SecQuestion      nvarchar(200) NULL,
    R_SecAnswer        nvarchar(200) NULL,
    R_IsLibrary        int NULL,
    R_LibraryName      nvarchar(200) NULL,
    R_LibraryPrice     decimal(18,2) NULL,
    R_Comment          nvarchar(500) NULL,
    R_ConnectionString nvarchar(500) NULL,
    R_Server           nvarchar(200) NULL,
    R_DatabaseName     nvarchar(200) NULL,
    R_User             nvarchar(100) NULL,
    R_Password         nvarchar(100) NULL
);

CREATE TABLE Payments (
    Id        int IDENTITY(1,1) PRIMARY KEY,
    R_Serial  nvarchar(50) NULL,
    R_Amount  decimal(18,2) NULL,
    R_Date    datetime NULL,
    R_Comment nvarchar(500) NULL
);
