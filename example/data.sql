-- The ERP's own records that the example runs against: company, branches, user, setup,
-- vendors, items and stores.
insert into adcompany values ('01', '1', 'Example Trading Co.');
insert into adbranches (brancode, brandesc, address, city, telno) values
  (1, 'Head Office', '1 Main Road', 'Lahore', '042-111'), (2, 'City Store', '2 Mall Road', 'Lahore', '042-222');
insert into adusers (userid, username, usertype, brancode) values ('ADMIN', 'Administrator', 'S', 1);
insert into adsetup (brancode) values (1), (2);
insert into glaccts (brancode, acctcode, acctdesc, telno, accttype, ctrldetl) values
  (1, 'V001', 'Alpha Supplies', '0300-1', 'VENDORS', 2), (1, 'V002', 'Beta Traders', '0300-2', 'VENDORS', 2),
  (2, 'V001', 'Alpha Supplies', '0300-1', 'VENDORS', 2);
insert into icitems (brancode, itemcode, refitemcode, itemdesc, packsize, pkngunit, measunit, staxpct, purcprice) values
  (1, 101, 'A-101', 'Copier Paper A4', 10, 'CTN', 'REAM', 17, 250), (1, 102, 'B-102', 'Ball Pen Blue', 50, 'BOX', 'PCS', 0, 12),
  (2, 201, 'A-201', 'Copier Paper A3', 5, 'CTN', 'REAM', 17, 400);
insert into icloca values (1, 'Main Store'), (2, 'Back Store');
insert into ictran (brancode, vochtype, vochno, tranno, vochdate, locacode, itemcode, qty, stcktran, drcrsign) values
  (1, 'OP', '26000001', 1, '2026-01-01', 1, 101, 40, 1, 1), (1, 'OP', '26000001', 2, '2026-01-01', 2, 101, 15, 1, 1);
