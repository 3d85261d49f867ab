-- A small data set: an open period round today, ADMIN's rights, a few accounts, two invoices.
DELETE FROM OEMast; DELETE FROM glaccts; DELETE FROM glmast; DELETE FROM gltranlink; DELETE FROM adsetup; DELETE FROM userrights;
INSERT INTO adsetup VALUES (CURDATE() - INTERVAL 1 YEAR, CURDATE() + INTERVAL 1 YEAR, NULL, 1);
INSERT INTO userrights VALUES ('ADMIN', 'OEUpdtCRV', 1, 1, 1, 1);
INSERT INTO glaccts VALUES (1, '1001', 'Cash in Hand'), (1, '1002', 'Cheques in Hand'), (1, '1003', 'Card Receivable'),
  (1, '1004', 'Bank Online'), (1, '2001', 'Walk-in Customer'), (1, '2002', 'Nour Trading'), (2, '1001', 'Cash in Hand (Branch 2)');
INSERT INTO glmast (brancode, vochtype, vochno, vochdate, corrcode, vochamnt) VALUES
  (1, 'CSL', 'CSL0001', CURDATE(), '2001', 1500.00), (1, 'CSL', 'CSL0002', CURDATE(), '2002', 820.50);
INSERT INTO gltranlink VALUES (1, 'CSL', 'CSL0001', CURDATE(), 'CSL_CASH', '1001', 1500.00, 0, 0),
  (1, 'CSL', 'CSL0001', CURDATE(), 'CSL', '2001', 0, 1500.00, 0), (1, 'CSL', 'CSL0002', CURDATE(), 'CSL_CARD', '1003', 820.50, 0, 0);
