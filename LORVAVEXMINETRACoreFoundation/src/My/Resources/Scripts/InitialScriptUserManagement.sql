-- Constant.InitialScriptUserManagement, run on the eBook (System) database by CHK_NET CLS_Project.EbookVerificationScript after
-- BDCurrentVersion. No code of the product reads an object of its own that this step would make or change; a database
-- made by CreateDatabaseScript is already at this version, so the step has nothing to do.
SET NOCOUNT ON;
