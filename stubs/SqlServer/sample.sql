-- Sample data for the start command (./start.sh): one company (A) with two branches, two accounts
-- (U001 and U002, password 1234 for both, kept as kmConvertPwd turns it: qrst), products with
-- their units and picking locations, vendors and a few bins.
insert V01 values ('A', '示範商行');
insert V02 values ('1', 'U001', '王小明', 'qrst', 'E001');
insert V02 values ('1', 'U002', '李小華', 'qrst', 'E002');
insert V08 values ('A', '1', '台北店');
insert V08 values ('A', '2', '台中店');
insert V34 values ('1', 'V001', '大同食品股份有限公司', '大同食品', '2');
insert V34 values ('1', 'V002', '統一企業股份有限公司', '統一企業', '2');
insert V34 values ('1', 'C001', '好客戶有限公司', '好客戶', '1');
insert I04 values ('P001', '綠茶 600ml', '600ml', '4710001000011', 'DR', 'Y', 'P', 'C101');
insert I04 values ('P002', '紅茶 600ml', '600ml', '4710001000028', 'DR', 'N', 'P', 'C102');
insert I04 values ('P003', '蘇打餅乾', '200g', '4710001000035', 'SN', 'N', 'P', 'C201');
insert I04 values ('M001', '包裝紙箱', '', '4710001000042', 'PK', 'N', 'M', '');
insert I09 values ('A', 'P001', 'Y', '瓶', '1', 1);
insert I09 values ('A', 'P001', 'N', '箱', '2', 24);
insert I09 values ('A', 'P002', 'Y', '箱', '2', 24);
insert I09 values ('A', 'P003', 'Y', '包', '1', 1);
insert I08 values ('A', '1', 'P001', 'A-01', '01', 12);
insert I08 values ('A', '1', 'P001', 'A-02', '02', 6);
insert I08 values ('A', '1', 'P002', 'B-01', '01', 24);
insert I08 values ('A', '2', 'P003', 'C-01', '01', 30);
insert U15 values ('A', '1', 'P001', 'A-01', '2026-12-01 09:00:00', 'U001', '2026-12-01 09:00:00');
insert U15 values ('A', '1', 'P001', 'A-02', '2026-12-02 09:00:00', 'U001', '2026-12-02 09:00:00');
insert U15 values ('A', '1', 'P002', 'A-01', '2026-12-03 09:00:00', 'U001', '2026-12-03 09:00:00');
insert U15 values ('A', '1', 'P003', 'B-05', '2026-12-04 09:00:00', 'U002', '2026-12-04 09:00:00');
