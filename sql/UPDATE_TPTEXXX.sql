-- Update server: the model of each transport database TPTEnnn (updated only where it exists).
CREATE DATABASE [UPDATE_TPTEXXX]
GO
USE [UPDATE_TPTEXXX]
GO
CREATE TABLE [dbo].[PARAMETROS] (
    [P_GRUPO] VARCHAR(30) NOT NULL,
    [P_CAMPO] VARCHAR(50) NOT NULL,
    [P_VALOR] VARCHAR(255) NULL,
    [P_DESCRIPCION] VARCHAR(255) NULL,
    [P_TIPO] CHAR(1) NULL,
    PRIMARY KEY ([P_GRUPO], [P_CAMPO])
)
GO
