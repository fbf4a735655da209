IF COL_LENGTH('dbo.bookingtransaction','country_id') IS NULL ALTER TABLE [dbo].[bookingtransaction] ADD [country_id] [INT] NULL
