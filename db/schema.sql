-- Tables of the cash receipt voucher form (sYearTag empty).
CREATE TABLE IF NOT EXISTS OEMast (
  brancode INT NOT NULL, doctype VARCHAR(10) NOT NULL, docno VARCHAR(20) NOT NULL, docdate DATE NULL,
  corrcode VARCHAR(20) NULL, refbrancode INT NULL, refdoctype VARCHAR(10) NULL, refdocno VARCHAR(20) NULL,
  cashcode VARCHAR(20) NULL, collcash DECIMAL(14,2) NULL,
  cheqcode VARCHAR(20) NULL, collcheq DECIMAL(14,2) NULL, cheqno VARCHAR(30) NULL, cheqbank VARCHAR(60) NULL,
  cardcd VARCHAR(20) NULL, collcard DECIMAL(14,2) NULL, cardno VARCHAR(30) NULL, cardbank VARCHAR(60) NULL,
  onlinecode VARCHAR(20) NULL, collonline DECIMAL(14,2) NULL, onlinerefno VARCHAR(30) NULL, onlinebank VARCHAR(60) NULL,
  tcollamnt DECIMAL(14,2) NULL, drcrtype VARCHAR(1) NULL, drcrsign INT NULL,
  iscancel INT NULL, cancuser VARCHAR(20) NULL, cancdttm VARCHAR(20) NULL,
  entruser VARCHAR(20) NULL, entrdttm VARCHAR(20) NULL, updtuser VARCHAR(20) NULL, updtdttm VARCHAR(20) NULL,
  PRIMARY KEY (brancode, doctype, docno)
);
CREATE TABLE IF NOT EXISTS glaccts (
  brancode INT NOT NULL, acctcode VARCHAR(20) NOT NULL, acctdesc VARCHAR(60) NULL,
  PRIMARY KEY (brancode, acctcode)
);
CREATE TABLE IF NOT EXISTS glmast (
  brancode INT NOT NULL, vochtype VARCHAR(10) NOT NULL, vochno VARCHAR(20) NOT NULL, vochdate DATE NULL,
  corrcode VARCHAR(20) NULL, vochamnt DECIMAL(14,2) NULL, collcash DECIMAL(14,2) NULL, collcheq DECIMAL(14,2) NULL,
  collcard DECIMAL(14,2) NULL, collonline DECIMAL(14,2) NULL, tcollamnt DECIMAL(14,2) NULL,
  PRIMARY KEY (brancode, vochtype, vochno)
);
CREATE TABLE IF NOT EXISTS gltranlink (
  brancode INT NOT NULL, vochtype VARCHAR(10) NOT NULL, vochno VARCHAR(20) NOT NULL, vochdate DATE NULL,
  trantype VARCHAR(20) NULL, acctcode VARCHAR(20) NULL, dramnt DECIMAL(14,2) NULL, cramnt DECIMAL(14,2) NULL,
  iscancel INT NULL
);
CREATE TABLE IF NOT EXISTS adsetup (
  perdfrom DATE NULL, perdto DATE NULL, postdate CHAR(10) NULL, edtdatealow INT NULL
);
CREATE TABLE IF NOT EXISTS userrights (
  userid VARCHAR(20) NOT NULL, formname VARCHAR(40) NOT NULL,
  alowadd INT NULL, alowedt INT NULL, alowdel INT NULL, alowprnt INT NULL,
  PRIMARY KEY (userid, formname)
);
