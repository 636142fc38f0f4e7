CREATE TABLE [dbo].[MyTest] ([my_pk] INT NOT NULL PRIMARY KEY, [my_Status] INT NULL)
