-- The central tables that fenleLor reads and writes, with the columns its statements name.
create table V01 (V01_00 nvarchar(1), V01_01 nvarchar(40));
create table V02 (V02_00A nvarchar(1), V02_01 nvarchar(8), V02_02 nvarchar(10), V02_03 nvarchar(12), V02_12 nvarchar(8));
create table V08 (V08_00 nvarchar(1), V08_01 nvarchar(2), V08_02 nvarchar(40));
create table V34 (V34_00A nvarchar(2), V34_01 nvarchar(8), V34_02 nvarchar(50), V34_03 nvarchar(16), V34_04 nvarchar(1));
create table I04 (I04_01 nvarchar(20), I04_02 nvarchar(60), I04_03 nvarchar(30), I04_08 nvarchar(16), I04_15 nvarchar(8), I04_18 nvarchar(1), I04_21 nvarchar(1), I04_22 nvarchar(10));
create table I08 (I08_00 nvarchar(1), I08_00A nvarchar(1), I08_01 nvarchar(20), I08_02 nvarchar(6), I08_03 nvarchar(6), I08_51 decimal(9,2));
create table I09 (I09_00 nvarchar(1), I09_01 nvarchar(20), I09_11 nvarchar(1), I09_12 nvarchar(6), I09_51 nvarchar(1), I09_56 decimal(9,2));
create table U15 (U15_00 nvarchar(1), U15_00A nvarchar(1), U15_01 nvarchar(20), U15_02 nvarchar(8), U15_03 datetime, U15_96 nvarchar(8), U15_97 datetime);
create unique index U15_K on U15 (U15_00, U15_00A, U15_01, U15_02);
create table U17 (U17_00 nvarchar(1), U17_00A nvarchar(1), U17_01 nvarchar(9), U17_02 datetime, U17_04 int, U17_05 nvarchar(20), U17_07 nvarchar(1), U17_08 nvarchar(8), U17_09 nvarchar(1), U17_96 nvarchar(8), U17_97 datetime);
create unique index U17_K on U17 (U17_00, U17_01, U17_04);
create table U18 (U18_00 nvarchar(1), U18_00A nvarchar(1), U18_01 nvarchar(9), U18_02 datetime, U18_04 nvarchar(8), U18_05 nvarchar(10), U18_08 nvarchar(8), U18_09 nvarchar(1), U18_12 nvarchar(20), U18_96 nvarchar(8), U18_97 datetime);
create unique index U18_K on U18 (U18_00, U18_01);
create table U19 (U19_00 nvarchar(1), U19_01 nvarchar(9), U19_02 datetime, U19_04 int, U19_05 nvarchar(20), U19_06 nvarchar(10), U19_07 nvarchar(1), U19_08 nvarchar(10), U19_09 nvarchar(1), U19_10 nvarchar(1), U19_52 decimal(9,2), U19_55 decimal(9,2), U19_96 nvarchar(8), U19_97 datetime);
create unique index U19_K on U19 (U19_00, U19_01, U19_04);
