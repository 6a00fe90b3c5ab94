-- Part of the SQL Server stand-in: the Evraro host database in its plainest working form, for
-- PostgreSQL (load it into the database evraro). The functions and the operator give the T-SQL
-- forms that Translate.vb does not rewrite; the tables and views are the ones Assist.exe's SQL reads
-- or writes, with sample rows of two companies of one financial year.
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
-- SQL Server turns text into dates and numbers where a column needs them, and reads dates day first.
CREATE CAST (text AS date) WITH INOUT AS ASSIGNMENT;
CREATE CAST (text AS timestamp) WITH INOUT AS ASSIGNMENT;
DO $$ BEGIN EXECUTE 'ALTER DATABASE ' || current_database() || ' SET datestyle = ''ISO, DMY'''; END $$;
CREATE FUNCTION year(d timestamp) RETURNS int AS $$ SELECT extract(year FROM d)::int $$ LANGUAGE sql IMMUTABLE;
CREATE FUNCTION month(d timestamp) RETURNS int AS $$ SELECT extract(month FROM d)::int $$ LANGUAGE sql IMMUTABLE;
CREATE FUNCTION datename_month(d timestamp) RETURNS text AS $$ SELECT trim(to_char(d, 'Month')) $$ LANGUAGE sql IMMUTABLE;
CREATE FUNCTION datediff_day(a timestamp, b timestamp) RETURNS int AS $$ SELECT (b::date - a::date) $$ LANGUAGE sql IMMUTABLE;
CREATE FUNCTION isnumeric(v text) RETURNS int AS $$ SELECT CASE WHEN trim(v) ~ '^[+-]?[0-9]+(\.[0-9]+)?$' THEN 1 ELSE 0 END $$ LANGUAGE sql IMMUTABLE;
CREATE FUNCTION isint(v text) RETURNS int AS $$ SELECT CASE WHEN trim(v) ~ '^[+-]?[0-9]+$' THEN 1 ELSE 0 END $$ LANGUAGE sql IMMUTABLE;

CREATE TABLE J_COMPANY (CO_PATH varchar(10) PRIMARY KEY, CO_CODE int, CO_NAME varchar(100), CO_SHORT varchar(20),
  FROM_YEAR_INT int, FROM_DATE date, TO_DATE date, CO_NW_GST_NO varchar(20), CO_STATE_CODE varchar(2), FROM_YEAR varchar(9),
  CO_DESIGNATION varchar(50), CO_WORK varchar(100), CO_ADD_1 varchar(100), CO_ADD_2 varchar(100), CO_CITY varchar(50),
  CO_PHONE_1 varchar(20), CO_PHONE_2 varchar(20), CO_PHONE_3 varchar(20), CO_MOBILE_1 varchar(20), CO_EMAIL varchar(100),
  CO_WEBSITE varchar(100), CO_PAN_NO varchar(10), CO_PINCODE varchar(6), CO_ADHAR_NO varchar(12), CO_BANK_DETAIL varchar(200));
CREATE TABLE MST_ACG_MAST (GRAC_CODE int PRIMARY KEY, GRAC_HEAD varchar(50), GRAC_TYPE varchar(1), PRIMARY_CD int);
CREATE TABLE MST_AC_MAST (CO_PATH varchar(10), AC_CODE int, AC_NAME varchar(100), GRAC_CODE int, ST_CODE int, BR_CODE int,
  ADD_1 varchar(100), ADD_2 varchar(100), MOBILE varchar(20), NW_GST_NO varchar(20), STATE_CODE varchar(2), MN_UND varchar(1),
  MN_CODE int, AC_ID varchar(20), TY_CODE int, BOOK_CD varchar(2), PRIMARY KEY (CO_PATH, AC_CODE));
CREATE TABLE MST_TR_PORT (CO_PATH varchar(10), TRNS_CODE int, TRNS_NAME varchar(100), PRIMARY KEY (CO_PATH, TRNS_CODE));
CREATE TABLE MST_IT_MAST (CO_PATH varchar(10), ITEM_CODE int, ITEM_NAME varchar(100), GRIT_CODE int, HSN_CODE varchar(10),
  CHR_CODE int, PU_RATE numeric(18,2), SL_RATE numeric(18,2), OP_QTY numeric(18,3), OP_PCS int, PRIMARY KEY (CO_PATH, ITEM_CODE));

CREATE TABLE I_SL_CHALLAN (CO_PATH varchar(10), ENT_NO int, TR_CODE int, SRAL_NO int, NCBILL_NO varchar(20), BILL_DATE date,
  NCCHLN_NO varchar(20), CHLN_DATE date, ORD_NO varchar(20), ORD_DATE date, LOT_NO varchar(20), DL_CODE int, AC_CODE int,
  BR_CODE int, TRNS_CODE int, ST_CODE int, TY_CODE int, HASTE varchar(50), TO_PCS int, TO_QTY numeric(18,3),
  TO_QTY1 numeric(18,3), TO_KGS numeric(18,3), SUB_TOT numeric(18,2), NET_TOT numeric(18,2), ROUND_OFF numeric(18,2),
  LR_NO varchar(20), LR_DATE date, WEIGHT numeric(18,3), FREIGHT numeric(18,2), DUE_DAYS int, DUE_DATE date,
  STATUS varchar(10), REMARK_1 varchar(100), REMARK_2 varchar(100),
  PER_1 numeric(18,2), AMT_1 numeric(18,2), PER_2 numeric(18,2), AMT_2 numeric(18,2), PER_3 numeric(18,2), AMT_3 numeric(18,2),
  PER_4 numeric(18,2), AMT_4 numeric(18,2), PER_5 numeric(18,2), AMT_5 numeric(18,2), PER_6 numeric(18,2), AMT_6 numeric(18,2),
  AL_HEAD1 varchar(50), AL_HEAD2 varchar(50), SGC varchar(1), SEND_ENTNO int, T_ADD numeric(18,2), T_LESS numeric(18,2),
  PM_1 varchar(1), PM_2 varchar(1), PM_3 varchar(1), PM_4 varchar(1), PM_5 varchar(1), PM_6 varchar(1),
  CHLN_NO int, CCHLN_NO varchar(20), PRIMARY KEY (CO_PATH, ENT_NO));
CREATE TABLE I_SL_CH_IT (CO_PATH varchar(10), TR_TYPE varchar(2), ENT_NO int, SR_NO int, AUTO_NO int, TR_CODE int,
  SGC varchar(1), NCCHLN_NO varchar(20), BILL_DATE date, ITEM_CODE int NOT NULL, IT_DISC1 varchar(50), IT_DISC2 varchar(50),
  IT_DISC3 varchar(50), IT_DISC4 varchar(50), IT_DISC5 varchar(50), IT_FLD int, IT_CUT numeric(18,2), IT_PCS int,
  IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_KGS numeric(18,3), IT_MRP numeric(18,2), IT_RATE numeric(18,2),
  IT_AMOUNT numeric(18,2), UNIT_CODE int, DISC_PER1 numeric(18,2), DISC_AMT1 numeric(18,2), DISC_PER2 numeric(18,2),
  DISC_AMT2 numeric(18,2), DISC_PER3 numeric(18,2), DISC_AMT3 numeric(18,2), VAT_PER1 numeric(18,2), VAT_AMT1 numeric(18,2),
  VAT_PER2 numeric(18,2), VAT_AMT2 numeric(18,2), IT_DISC6 varchar(50), XX_ENTNO int, XX_ENT_SRNO int, STOCK_CP varchar(1),
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO));

CREATE TABLE T_SALES (CO_PATH varchar(100), CO_CODE int, ENT_NO int, TR_CODE int, BOOK_NO int, SRAL_NO int, BILL_NO
  int, CBILL_NO varchar(100), NCBILL_NO varchar(100), BILL_DATE date, CHLN_NO int, CCHLN_NO varchar(100), NCCHLN_NO
  varchar(100), CHLN_DATE date, ORD_NO varchar(100), ORD_DATE date, LOT_NO varchar(100), DL_CODE int, AC_CODE int,
  BR_CODE int, TRNS_CODE int, ST_CODE int, TY_CODE int, HASTE varchar(100), TO_PCS int, TO_QTY numeric(18,3), TO_QTY1
  numeric(18,3), TO_KGS numeric(18,3), SUB_TOT numeric(18,3), NET_TOT numeric(18,3), ROUND_OFF numeric(18,3), LR_NO
  varchar(100), LR_DATE date, WEIGHT numeric(18,3), FREIGHT numeric(18,3), DUE_DAYS int, DUE_DATE date, STATUS
  varchar(100), REMARK_1 varchar(100), REMARK_2 varchar(100), REMARK_3 varchar(100), PER_1 numeric(18,3), AMT_1
  numeric(18,3), PER_2 numeric(18,3), AMT_2 numeric(18,3), PER_3 numeric(18,3), AMT_3 numeric(18,3), PER_4
  numeric(18,3), AMT_4 numeric(18,3), PER_5 numeric(18,3), AMT_5 numeric(18,3), PER_6 numeric(18,3), AMT_6
  numeric(18,3), AL_HEAD1 varchar(100), AL_HEAD2 varchar(100), AL_HEAD3_RD varchar(100), SGC varchar(100), SEND_ENTNO
  int, T_ADD numeric(18,3), T_LESS numeric(18,3), PM_1 varchar(100), PM_2 varchar(100), PM_3 varchar(100), PM_4
  varchar(100), PM_5 varchar(100), PM_6 varchar(100), PM_7 varchar(100), PER_7 numeric(18,3), AMT_7 numeric(18,3),
  PRINT_COPY int, OPEN_CLOSE varchar(100), DOLLAR_RATE numeric(18,3), SGST_PER numeric(18,3), CGST_PER numeric(18,3),
  IGST_PER numeric(18,3), CESS_PER numeric(18,3), SGST_AMT numeric(18,3), CGST_AMT numeric(18,3), IGST_AMT
  numeric(18,3), CESS_AMT numeric(18,3), TXA_GST_AMT numeric(18,3), RD_AMT1 numeric(18,3), ADD_AMT1 numeric(18,3),
  ADD_AMT1_HEAD varchar(100), ADD_AMT3_HEAD varchar(100), EWAY_NO varchar(100), EWAY_DATE varchar(20), EWAY_DATE_UPTO varchar(20),
  BALE_NO_INT int, SL_STATE_CODE int, T_TDS_PER numeric(18,3), T_TDS_AMT numeric(18,3), SLAB_CODE varchar(20),
  TOT_GST_PER numeric(18,3), TAXABLE_AMT numeric(18,3), TCS_PER numeric(18,3), TCS_AMT numeric(18,3), BRKCOMMI_PER
  numeric(18,3), IRN varchar(100), ACK_NO varchar(100), ACK_DATE varchar(20), CREATED_BY varchar(100), CREATED_TIME timestamp,
  PRIMARY KEY (CO_PATH, ENT_NO));
CREATE TABLE T_SL_ITEM (CO_PATH varchar(100), CO_CODE int, ENT_NO int, SR_NO int, TR_TYPE varchar(100), TR_CODE int,
  NCBILL_NO varchar(100), BILL_DATE date, SGC varchar(100), ITEM_CODE int NOT NULL, IT_DISC1 varchar(100), IT_DISC2
  varchar(100), IT_DISC3 varchar(100), IT_DISC4 varchar(100), IT_DISC5 varchar(100), IT_DISC6 varchar(100), IT_FLD int,
  IT_CUT numeric(18,3), IT_CHADTI numeric(18,3), IT_PCS int, IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_KGS
  numeric(18,3), IT_MRP numeric(18,3), IT_RATE numeric(18,3), UNIT_CODE int, IT_AMOUNT numeric(18,3), DISC_PER1
  numeric(18,3), DISC_AMT1 numeric(18,3), DISC_PER2 numeric(18,3), DISC_AMT2 numeric(18,3), DISC_PER3 numeric(18,3),
  DISC_AMT3 numeric(18,3), VAT_PER1 numeric(18,3), VAT_AMT1 numeric(18,3), VAT_PER2 numeric(18,3), VAT_AMT2
  numeric(18,3), XX_ENT_NO int, XX_SR_NO int, IT_NET_AMOUNT numeric(18,3), IT_RT_PCS int, IT_BL_PCS int, FOLD_PER
  numeric(18,3), FOLD_AMT numeric(18,3), STOCK_CP varchar(100), PU_CODE int, PU_BILLNO varchar(20), PU_SRALNO varchar(20), PU_LESSPER1
  numeric(18,3), PU_LESSAMT1 numeric(18,3), SGST_P numeric(18,3), SGST_A numeric(18,3), CGST_P numeric(18,3), CGST_A
  numeric(18,3), IGST_P numeric(18,3), IGST_A numeric(18,3), TOT_GST_P numeric(18,3), TOT_GST_A numeric(18,3), DIS_PER1
  numeric(18,3), DIS_AMT1 numeric(18,3), DIS_PER2 numeric(18,3), DIS_AMT2 numeric(18,3), RD_RATE1 numeric(18,3), RD_AMT1
  numeric(18,3), ADD_AMT1 numeric(18,3), ADD_PER1 numeric(18,3), IT_ROUND_OFF numeric(18,3), INWARD_QTY numeric(18,3),
  SHTG_QTY numeric(18,3), NET_MRP numeric(18,3), REF_CHLNNO varchar(100), REF_ORDNO varchar(100), IT_BALE numeric(18,3),
  HSN_CODE varchar(20), CESS_P numeric(18,3), CESS_A numeric(18,3), IT_ADLS numeric(18,3), IT_TAXABLE numeric(18,3),
  IT_FINAL numeric(18,3), IT_GRS_PCS int, IT_GRS_KGS numeric(18,3), IT_LESS_KGS numeric(18,3), PRIMARY KEY (CO_PATH,
  ENT_NO, SR_NO));
CREATE TABLE T_TRANDATA (CO_PATH varchar(100), CO_CODE int, ENT_NO int, ENT_DATE date, TR_TYPE varchar(100), SR_NO
  int, NCBILL_NO varchar(100), TR_CODE int, AC_CODE int, DR_AMOUNT numeric(18,3), CR_AMOUNT numeric(18,3), REMARK_1
  varchar(100), REMARK_2 varchar(100), SP_TYPE varchar(100), CBJ varchar(100), PEND varchar(100), BILL_NO int, CHQ_SELE
  int, CR_AMT numeric(18,3), DB_AMT numeric(18,3), CHQ_CODE int, CB_ENT int, TIK_UN int, PRIMARY KEY (CO_PATH, TR_TYPE,
  ENT_NO, SR_NO));
CREATE TABLE I_SL_ORDER (CO_PATH varchar(100), ENT_NO int, TR_CODE int, NCBILL_NO varchar(100), HASTE varchar(100),
  DL_CODE int, AC_CODE int, BR_CODE int, TRNS_CODE int, ST_CODE int, TY_CODE int, TO_PCS int, TO_QTY numeric(18,3),
  TO_QTY1 numeric(18,3), TO_KGS numeric(18,3), SUB_TOT numeric(18,3), NET_TOT numeric(18,3), ROUND_OFF numeric(18,3),
  DUE_DAYS int, REMARK_1 varchar(100), REMARK_2 varchar(100), PER_1 numeric(18,3), PER_2 numeric(18,3), PER_3
  numeric(18,3), PER_4 numeric(18,3), PER_5 numeric(18,3), PER_6 numeric(18,3), PM_1 varchar(100), PM_2 varchar(100),
  PM_3 varchar(100), PM_4 varchar(100), PM_5 varchar(100), PM_6 varchar(100), AMT_1 numeric(18,3), AMT_2 numeric(18,3),
  AMT_3 numeric(18,3), AMT_4 numeric(18,3), AMT_5 numeric(18,3), AMT_6 numeric(18,3), T_ADD numeric(18,3), T_LESS
  numeric(18,3), SGC varchar(100), BILL_DATE date, OPEN_CLOSE varchar(100), LOT_NO varchar(100), ORD_NO varchar(100),
  ORD_DATE date, DUE_DATE date, PRIMARY KEY (CO_PATH, ENT_NO));
CREATE TABLE I_SL_ORD_IT (CO_PATH varchar(100), ENT_NO int, TR_CODE int, TR_TYPE varchar(100), SR_NO int, NCBILL_NO
  varchar(100), BILL_DATE date, ITEM_CODE int NOT NULL, IT_DISC1 varchar(100), IT_DISC2 varchar(100), IT_DISC3
  varchar(100), IT_DISC4 varchar(100), IT_DISC5 varchar(100), IT_DISC6 varchar(100), IT_FLD int, IT_CUT numeric(18,3),
  IT_PCS int, IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_KGS numeric(18,3), IT_RATE numeric(18,3), IT_MRP
  numeric(18,3), UNIT_CODE int, IT_AMOUNT numeric(18,3), DISC_PER1 numeric(18,3), DISC_AMT1 numeric(18,3), DISC_PER2
  numeric(18,3), DISC_AMT2 numeric(18,3), VAT_PER1 numeric(18,3), VAT_AMT1 numeric(18,3), SGC varchar(100), ISS_PCS int,
  ISS_QTY numeric(18,3), STK_PCS int, STK_QTY numeric(18,3), STOCK_CP varchar(100), RD_RATE1 numeric(18,3), RD_AMT1
  numeric(18,3), DIS_PER1 numeric(18,3), DIS_AMT1 numeric(18,3), DIS_PER2 numeric(18,3), DIS_AMT2 numeric(18,3),
  ADD_PER1 numeric(18,3), ADD_AMT1 numeric(18,3), SGST_P numeric(18,3), SGST_A numeric(18,3), CGST_P numeric(18,3),
  CGST_A numeric(18,3), IGST_P numeric(18,3), IGST_A numeric(18,3), TOT_GST_P numeric(18,3), TOT_GST_A numeric(18,3),
  IT_ADLS numeric(18,3), IT_TAXABLE numeric(18,3), IT_ROUND numeric(18,3), IT_FINAL numeric(18,3), IT_BALE
  numeric(18,3), PRIMARY KEY (CO_PATH, ENT_NO, SR_NO));
CREATE TABLE T_CASH_RPD (CO_PATH varchar(10), ENT_NO int, SR_NO int, SP_TYPE varchar(10), XX_ENT int, ADJUST numeric(18,2),
  TOT_DISC numeric(18,2), NEW varchar(1), PRIMARY KEY (CO_PATH, ENT_NO, SR_NO));

CREATE VIEW VW_MST_AC_MAST AS SELECT A.*, T.TRNS_NAME FROM MST_AC_MAST A LEFT JOIN MST_TR_PORT T ON A.CO_PATH = T.CO_PATH AND T.TRNS_CODE = 1;

-- The two companies keep the financial year (April to March) of the day the script is loaded.
INSERT INTO J_COMPANY (CO_PATH, CO_CODE, CO_NAME, CO_SHORT, FROM_YEAR_INT, FROM_DATE, TO_DATE, FROM_YEAR, CO_NW_GST_NO, CO_STATE_CODE,
  CO_ADD_1, CO_CITY, CO_MOBILE_1, CO_EMAIL, CO_PAN_NO, CO_PINCODE)
  SELECT 'A01', 1, 'ANAND SYNTHETICS', 'ANAND', y, make_date(y, 4, 1), make_date(y + 1, 3, 31), y || '-' || (y + 1),
    '24AAACT1234F1Z5', '24', 'RING ROAD', 'SURAT', '9825000001', 'accounts@anand.example', 'AAACT1234F', '395002'
  FROM (SELECT extract(year FROM current_date - interval '3 months')::int AS y) f;
INSERT INTO J_COMPANY (CO_PATH, CO_CODE, CO_NAME, CO_SHORT, FROM_YEAR_INT, FROM_DATE, TO_DATE, FROM_YEAR, CO_NW_GST_NO, CO_STATE_CODE,
  CO_ADD_1, CO_CITY, CO_MOBILE_1, CO_PINCODE)
  SELECT 'B01', 2, 'ANAND FABRICS', 'ANANDF', FROM_YEAR_INT, FROM_DATE, TO_DATE, FROM_YEAR, '24AAACT1234F2Z4', '24', 'RING ROAD', 'SURAT',
    '9825000002', '395002' FROM J_COMPANY;
INSERT INTO MST_ACG_MAST VALUES (1, 'BOOKS', 'B', 1), (2, 'SUNDRY DEBTORS', 'D', 2), (3, 'BROKERS', 'B', 3), (48, 'SUNDRY CREDITORS', 'C', 48);
INSERT INTO MST_AC_MAST (CO_PATH, AC_CODE, AC_NAME, GRAC_CODE, ST_CODE, BR_CODE, ADD_1, MOBILE, NW_GST_NO, STATE_CODE, MN_UND, MN_CODE, AC_ID) VALUES
  ('A01', 1, 'SALES BOOK', 1, 1, 0, '', '', '', '24', 'M', 1, 'B1'),
  ('A01', 2, 'CASH BOOK', 1, 1, 0, '', '', '', '24', 'M', 2, 'B2'),
  ('A01', 101, 'KRISHNA TRADERS', 2, 1, 201, 'RING ROAD, SURAT', '9825011111', '24AAKCK1111A1Z1', '24', 'M', 101, 'P101'),
  ('A01', 102, 'MAHALAXMI SAREES', 2, 2, 201, 'MG ROAD, MUMBAI', '9820022222', '27AAMCM2222B1Z2', '27', 'M', 102, 'P102'),
  ('A01', 201, 'RAMESH BROKER', 3, 1, 0, 'SURAT', '9825033333', '', '24', 'M', 201, 'B201'),
  ('B01', 1, 'SALES BOOK', 1, 1, 0, '', '', '', '24', 'M', 1, 'B1'),
  ('B01', 101, 'KRISHNA TRADERS', 2, 1, 0, 'RING ROAD, SURAT', '9825011111', '24AAKCK1111A1Z1', '24', 'M', 101, 'P101');
UPDATE MST_AC_MAST SET BOOK_CD = CASE AC_NAME WHEN 'SALES BOOK' THEN 'SL' WHEN 'CASH BOOK' THEN 'CB' ELSE '' END;
INSERT INTO MST_TR_PORT VALUES ('A01', 1, 'VRL LOGISTICS'), ('A01', 2, 'PATEL ROADWAYS'), ('B01', 1, 'VRL LOGISTICS');
INSERT INTO MST_IT_MAST VALUES ('A01', 11, 'DIESEL', 1, '2710', 1, 90.50, 92.00, 1000, 0),
  ('A01', 12, 'RAYON 60 GSM', 2, '5408', 2, 45.00, 48.00, 500, 20), ('B01', 11, 'DIESEL', 1, '2710', 1, 90.50, 92.00, 800, 0);
INSERT INTO I_SL_CHALLAN (CO_PATH, ENT_NO, TR_CODE, NCCHLN_NO, CHLN_NO, CHLN_DATE, BILL_DATE, AC_CODE, TRNS_CODE, TO_QTY, SUB_TOT, NET_TOT, SGC, HASTE)
  VALUES ('A01', 1, 101, '1', 1, '2025-05-02', '2025-05-02', 101, 1, 100, 9050, 9050, 'F', '9825000001');
INSERT INTO I_SL_CH_IT (CO_PATH, TR_TYPE, ENT_NO, SR_NO, TR_CODE, ITEM_CODE, IT_QTY, IT_RATE, IT_AMOUNT, UNIT_CODE, STOCK_CP)
  VALUES ('A01', 'SL', 1, 1, 101, 11, 100, 90.50, 9050, 2, 'P');
