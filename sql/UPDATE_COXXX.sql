-- Update server: the model of each COnnn. Only its procedures and functions are compared.
CREATE DATABASE [UPDATE_COXXX]
GO
USE [UPDATE_COXXX]
GO
-- The company's row in the system database.
CREATE PROCEDURE [dbo].[DAZ_CO_EMPRESA] @empresa SMALLINT
AS
BEGIN
    SELECT * FROM DAZ000..EMPRESAS WHERE E_EMPRESA = @empresa
END
GO
