-- Stands in for the ERP's ERPSYSTEM database on SQL Server: the settings table and the
-- exclusion table netmemory (its business object sits in the ErpSystem namespace).
use ERPSYSTEM;
CREATE TABLE mkseinstellungen (pk_id int IDENTITY(1,1) PRIMARY KEY, einst_key nvarchar(50) NOT NULL UNIQUE,
  einst_xml nvarchar(max) DEFAULT '');
CREATE TABLE netmemory (pk_id int IDENTITY(1,1) PRIMARY KEY, [key] nvarchar(50) DEFAULT '',
  integer1 int DEFAULT 0, string1 nvarchar(255) DEFAULT '', boolean1 bit DEFAULT 0,
  erst_user nvarchar(20) DEFAULT '', erst_dat datetime DEFAULT GETDATE());
