-- Constant.SqlCreateTablePassComment, run on the Pass database by CHK_NET CLS_Project.PassVerificationScript: the comments
-- of a question (EVRERA Forms/Comment appends to C_REVISIONES.COMENTARIOS), added to a database that lacks them.
IF NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = N'C_REVISIONES' AND COLUMN_NAME = N'COMENTARIOS')
    ALTER TABLE C_REVISIONES ADD COMENTARIOS nvarchar(max) NULL;
