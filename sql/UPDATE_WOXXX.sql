-- Update server: the model of each payroll database WOnnn (the payroll program's own tables are not
-- compared: only procedures and functions).
CREATE DATABASE [UPDATE_WOXXX]
GO
USE [UPDATE_WOXXX]
GO
-- The period yyyymm of a date.
CREATE FUNCTION [dbo].[DAZ_PERIODO] (@fecha DATETIME)
RETURNS INT
AS
BEGIN
    RETURN YEAR(@fecha) * 100 + MONTH(@fecha)
END
GO
