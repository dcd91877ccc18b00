-- Tables that only the helper module (eyazdll4 / bririrex) reads or writes, for firm 001.
CREATE TABLE [dbo].[tbl_001_parametre] (
    [a_sube_id] int NOT NULL, [a_kod] nvarchar(10) NOT NULL, [a_deg] nvarchar(255) NULL, PRIMARY KEY ([a_sube_id], [a_kod]))
GO
CREATE TABLE [dbo].[tbl_001_sayac] (
    [a_tablo] nvarchar(100) NOT NULL, [a_tur] int NOT NULL, [a_deger] int NULL, PRIMARY KEY ([a_tablo], [a_tur]))
GO
CREATE TABLE [dbo].[tbl_sozluk] (
    [a_turkce] nvarchar(500) NOT NULL, [a_english] nvarchar(500) NULL, [a_german] nvarchar(500) NULL,
    [a_french] nvarchar(500) NULL, [a_russian] nvarchar(500) NULL, [a_flameng] nvarchar(500) NULL,
    [a_farsca] nvarchar(500) NULL, [a_cince] nvarchar(500) NULL, [a_arapca] nvarchar(500) NULL,
    [a_japonca] nvarchar(500) NULL, [a_italyan] nvarchar(500) NULL, [a_ispanyol] nvarchar(500) NULL,
    [a_azeri] nvarchar(500) NULL, PRIMARY KEY ([a_turkce]))
GO
CREATE TABLE [dbo].[tbl_001_sillog] (
    [a_modul] nvarchar(100) NULL, [a_islem] nvarchar(50) NULL, [a_tur] int NULL, [a_evid] int NULL,
    [a_kod] nvarchar(50) NULL, [a_bno] nvarchar(50) NULL, [a_turadi] nvarchar(100) NULL, [a_ack] nvarchar(max) NULL,
    [a_cuser] int NULL, [a_tarih] datetime NULL)
GO
CREATE TABLE [dbo].[tbl_efatura] (
    [a_vkn] nvarchar(11) NOT NULL, [a_tarih] datetime NULL, PRIMARY KEY ([a_vkn]))
GO
CREATE TABLE [dbo].[tbl_001_eticaretuye] (
    [a_tip] int NOT NULL, [a_ref_id] int NOT NULL, PRIMARY KEY ([a_tip], [a_ref_id]))
GO
