-- The tables of the sample tracking system, in T-SQL. The example and the tests create their
-- database from this script.
CREATE TABLE [Project] (
    [ProjectID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ProjectNo] varchar(50) NULL,
    [ProjectName] varchar(50) NULL,
    [ProjectDate] datetime NULL,
    [ProjectIsActive] bit NULL
);
CREATE TABLE [User] (
    [UserID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [UserNo] varchar(50) NULL,
    [UserName] varchar(50) NULL,
    [UserPassword] varchar(50) NULL,
    [UserIsActive] bit NULL
);
CREATE TABLE [Sample] (
    [SampleID] bigint IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [SampleNo] varchar(50) NULL,
    [SampleName] varchar(256) NULL,
    [SampleBarCode] varchar(256) NULL,
    [SampleDate] datetime NULL,
    [SampleLocation] varchar(50) NULL,
    [SampleNotes] varchar(256) NULL,
    [SampleCustomField1] varchar(50) NULL,
    [SampleCustomField2] varchar(50) NULL,
    [SampleCustomField3] varchar(50) NULL,
    [SampleCustomField4] varchar(50) NULL,
    [SampleCustomField5] varchar(50) NULL,
    [IsActive] bit NULL,
    [ProjectID] int NOT NULL,
    [UserID] int NOT NULL,
    [SampleParentID] bigint NULL,
    -- The adapters read a missing parent as 0 and write it back so; the parent key leaves 0 out.
    [SampleParentKey] AS (NULLIF([SampleParentID], 0)) PERSISTED,
    CONSTRAINT [FK_Sample_Project] FOREIGN KEY ([ProjectID]) REFERENCES [Project] ([ProjectID]),
    CONSTRAINT [FK_Sample_User] FOREIGN KEY ([UserID]) REFERENCES [User] ([UserID]),
    CONSTRAINT [FK_Sample_SampleParent] FOREIGN KEY ([SampleParentKey]) REFERENCES [Sample] ([SampleID])
);
