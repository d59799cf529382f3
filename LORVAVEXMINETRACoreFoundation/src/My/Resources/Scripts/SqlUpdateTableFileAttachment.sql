-- Constant.SqlUpdateTableFileAttachment, run on the eBook (System) database by CHK_NET CLS_Project.EbookVerificationScript:
-- FileAttach with the columns eBOOK.DataLayer CLS_FileAttach writes and reads (CLS_FileAttachInfo.COL_*), added to a
-- database that lacks them.
IF NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = N'FileAttach' AND COLUMN_NAME = N'ContentType')
    ALTER TABLE FileAttach ADD ContentType nvarchar(100) NULL;
IF NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = N'FileAttach' AND COLUMN_NAME = N'ProgramSec')
    ALTER TABLE FileAttach ADD ProgramSec nvarchar(100) NULL;
IF NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = N'FileAttach' AND COLUMN_NAME = N'IdSec')
    ALTER TABLE FileAttach ADD IdSec int NULL;
IF NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = N'FileAttach' AND COLUMN_NAME = N'AttachDate')
    ALTER TABLE FileAttach ADD AttachDate datetime NULL DEFAULT (GETDATE());
