-- Part of the SQL Server stand-in: the Evraro host database in its plainest working form, for
-- PostgreSQL (load it into the database evraro). The functions and the operator give the T-SQL
-- forms that Translate.vb does not rewrite; the tables and views are the ones AppAssist.exe's SQL reads
-- or writes, with sample rows of two companies of one financial year and one sale of the year before.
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
CREATE FUNCTION isnumeric(v numeric) RETURNS int AS $$ SELECT 1 $$ LANGUAGE sql IMMUTABLE;
CREATE FUNCTION getdate() RETURNS timestamp AS $$ SELECT localtimestamp $$ LANGUAGE sql STABLE;
CREATE FUNCTION isint(v text) RETURNS int AS $$ SELECT CASE WHEN trim(v) ~ '^[+-]?[0-9]+$' THEN 1 ELSE 0 END $$ LANGUAGE sql IMMUTABLE;

CREATE TABLE J_COMPANY (CO_PATH varchar(10) PRIMARY KEY, CO_CODE int, CO_NAME varchar(100), CO_SHORT varchar(20),
  FROM_YEAR_INT int, FROM_DATE date, TO_DATE date, CO_GST_NO varchar(20), CO_NW_GST_NO varchar(20), CO_STATE_CODE varchar(2), FROM_YEAR varchar(9),
  CO_DESIGNATION varchar(50), CO_WORK varchar(100), CO_ADD_1 varchar(100), CO_ADD_2 varchar(100), CO_CITY varchar(50),
  CO_PHONE_1 varchar(20), CO_PHONE_2 varchar(20), CO_PHONE_3 varchar(20), CO_MOBILE_1 varchar(20), CO_EMAIL varchar(100),
  CO_WEBSITE varchar(100), CO_PAN_NO varchar(10), CO_PINCODE varchar(6), CO_ADHAR_NO varchar(12), CO_BANK_DETAIL varchar(200));
CREATE TABLE MST_ACG_MAST (GRAC_CODE int PRIMARY KEY, GRAC_HEAD varchar(50), GRAC_TYPE varchar(1), PRIMARY_CD int);
CREATE TABLE MST_AC_MAST (CO_PATH varchar(10), AC_CODE int, AC_NAME varchar(100), GRAC_CODE int, ST_CODE int, BR_CODE int,
  ADD_1 varchar(100), ADD_2 varchar(100), MOBILE varchar(20), NW_GST_NO varchar(20), STATE_CODE varchar(2), MN_UND varchar(1),
  MN_CODE int, AC_ID varchar(20), TY_CODE int, BOOK_CD varchar(2), PRIMARY KEY (CO_PATH, AC_CODE));
CREATE TABLE MST_TR_PORT (CO_PATH varchar(10), TRNS_CODE int, TRNS_NAME varchar(100), ADD_1 varchar(100), CITY varchar(50),
  PHONE_1 varchar(20), PRIMARY KEY (CO_PATH, TRNS_CODE));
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

-- The other tables and columns that the program's own views (FormSync.Views.vb) read.
CREATE TABLE I_AGENCY_SL_ORDER (AC_CODE int, BILL_DATE date, BR_CODE int, CO_PATH varchar(100), DL_CODE int, ENT_NO
  int, LOT_NO varchar(100), NCBILL_NO varchar(100), OPEN_CLOSE varchar(100), REMARK_1 varchar(100), REMARK_2
  varchar(100));
CREATE TABLE I_JOB_ISSUE (AC_CODE int, CHLN_DATE date, CO_PATH varchar(100), ENT_NO int, ISS_PCS int, ISS_QTY
  numeric(18,3), ITEM_CODE int, LAST_YEAR varchar(100), NCCHLN_NO varchar(100), REMARK_1 varchar(100), TR_CODE int);
CREATE TABLE I_JOB_RECEIPT (AC_CODE int, AC_NAME varchar(100), BILL_DATE date, CO_PATH varchar(100), ENT_NO int,
  NCBILL_NO varchar(100), REMARK_1 varchar(100), TR_CODE int);
CREATE TABLE I_JOB_REC_IT (AC_CODE int, BR_CODE int, CHLN_DATE date, CHLN_NO int, CONS_PCS int, CONS_QTY
  numeric(18,3), CO_CODE int, CO_PATH varchar(100), CP varchar(100), CUT_PEND varchar(100), ENT_NO int, FLT_CODE int,
  GP_CODE int, GP_CUT numeric(18,3), GP_PCS int, GP_TP varchar(100), INWARDLINKNO varchar(100), ISS_PCS int, ISS_QTY
  numeric(18,3), ITEM_CODE int, IT_AMOUNT numeric(18,3), IT_CUT numeric(18,3), IT_PCS int, IT_RATE numeric(18,3),
  JOB_CARDNO varchar(100), JOB_RATE numeric(18,3), LAST_YEAR varchar(100), LOTNO varchar(100), NCCHLN_NO varchar(100),
  NO_SR int, PLAIN_PCS int, PLAIN_QTY numeric(18,3), PU_CODE int, RATE_PER numeric(18,3), REC_QTY numeric(18,3),
  REF_CHNO varchar(100), REMARK_1 varchar(100), REMARK_2 varchar(100), SGC varchar(100), SHORT_PCS int, SHORT_QTY
  numeric(18,3), SH_TG varchar(100), SND_ENTNO int, SND_ENT_SRNO int, SND_QTY numeric(18,3), SND_QTY_TP numeric(18,3),
  SRAL_NO int, SR_NO int, TR_CODE int);
CREATE TABLE I_MILL_GP (AC_CODE int, BILL_DATE date, CO_PATH varchar(100), ENT_NO int, IT_PCS int, NCBILL_NO
  varchar(100), REC_QTY numeric(18,3), REMARK_1 varchar(100), SHORT_QTY numeric(18,3), SH_TG varchar(100), SND_ENTNO
  int, SND_QTY numeric(18,3), SRAL_NO int, TO_PCS int, TO_REC_QTY numeric(18,3));
CREATE TABLE I_MILL_IT (AC_CODE int, CHLN_DATE date, CO_PATH varchar(100), ENT_NO int, ISS_KGS numeric(18,3), ISS_PCS
  int, ISS_QTY numeric(18,3), ITEM_CODE int, IT_PCS int, IT_RATE numeric(18,3), PU_CODE int, PU_RATE numeric(18,3),
  REC_KGS numeric(18,3), SHORT_KGS numeric(18,3), SND_ENTNO int, SND_QTY numeric(18,3));
ALTER TABLE MST_ACG_MAST ADD IF NOT EXISTS GRCHR_CODE int;
CREATE TABLE MST_AC_MAIN_MAST (AC_CODE int, AC_NAME varchar(100), CO_PATH varchar(100));
ALTER TABLE MST_AC_MAST ADD IF NOT EXISTS ABWML_TYPE varchar(100), ADD IF NOT EXISTS AC_ALIAS varchar(100), ADD IF NOT
  EXISTS AC_BANK_1 varchar(100), ADD IF NOT EXISTS AC_BANK_2 varchar(100), ADD IF NOT EXISTS AC_NO_1 varchar(100), ADD
  IF NOT EXISTS AC_NO_2 varchar(100), ADD IF NOT EXISTS ADD_3 varchar(100), ADD IF NOT EXISTS ADHAR_NO varchar(100), ADD
  IF NOT EXISTS AGCY_NCBILL_NO varchar(100), ADD IF NOT EXISTS AL_HEAD1 varchar(100), ADD IF NOT EXISTS AL_HEAD2
  varchar(100), ADD IF NOT EXISTS
  AREA_CODE int, ADD IF NOT EXISTS BOOK_NO int, ADD IF NOT EXISTS BOOK_YN
  varchar(100), ADD IF NOT EXISTS BRK_COMMI numeric(18,3), ADD IF NOT EXISTS CAPITAL numeric(18,3), ADD IF NOT EXISTS
  CHLN_DATE date, ADD IF NOT EXISTS CH_STATUS varchar(100), ADD IF NOT EXISTS CL_BAL numeric(18,3), ADD IF NOT EXISTS
  CL_DRCR varchar(100), ADD IF NOT EXISTS COMMI_PER numeric(18,3), ADD IF NOT
  EXISTS CONTACT_PERSON numeric(18,3), ADD IF NOT EXISTS CO_CODE int, ADD IF NOT EXISTS CREATE_DATE date, ADD IF NOT
  EXISTS CR_AMT numeric(18,3), ADD IF NOT EXISTS CST_NO varchar(100), ADD IF NOT EXISTS DHARA_PER numeric(18,3), ADD IF
  NOT EXISTS DIST varchar(100), ADD IF NOT EXISTS DL_CODE int, ADD IF NOT EXISTS DR_AMT numeric(18,3), ADD IF NOT EXISTS
  DTL_SMRY varchar(100), ADD IF NOT EXISTS DUE_DATE date, ADD IF NOT EXISTS DUE_DAYS int, ADD IF NOT EXISTS EDU_PER
  numeric(18,3), ADD IF NOT EXISTS EMAIL varchar(100), ADD IF NOT EXISTS ENT_NO int, ADD IF NOT EXISTS EWAY_PASS
  varchar(100), ADD IF NOT EXISTS E_COMM varchar(100), ADD IF NOT EXISTS FADD_1 varchar(100), ADD IF NOT EXISTS FADD_2
  varchar(100), ADD IF NOT EXISTS FDIST varchar(100), ADD IF NOT EXISTS FMOBILE varchar(100), ADD IF NOT EXISTS FPHONE
  varchar(100), ADD IF NOT EXISTS FREIGHT numeric(18,3), ADD IF NOT EXISTS FSTATE varchar(100), ADD IF NOT EXISTS
  FST_NAME varchar(100), ADD IF NOT EXISTS GST_AMT numeric(18,3), ADD IF NOT EXISTS GST_NO varchar(100), ADD IF NOT
  EXISTS GST_PER numeric(18,3), ADD IF NOT EXISTS HASTE varchar(100), ADD IF NOT EXISTS HEAD1 varchar(100), ADD IF NOT
  EXISTS HEAD2 varchar(100), ADD IF NOT EXISTS HEAD3 varchar(100), ADD IF NOT EXISTS IDX_CD int, ADD IF NOT EXISTS
  INCLUD_TAX varchar(100), ADD IF NOT EXISTS INT_PER numeric(18,3), ADD IF NOT EXISTS LOT_NO varchar(100), ADD IF NOT
  EXISTS LR_DATE date, ADD IF NOT EXISTS LR_NO varchar(100), ADD IF NOT EXISTS MAX_LVL int, ADD IF NOT EXISTS MIN_LVL
  varchar(100), ADD IF NOT EXISTS NCBILL_NO varchar(100), ADD IF NOT EXISTS NCCHLN_NO varchar(100), ADD IF NOT EXISTS
  NET_TOT numeric(18,3), ADD IF NOT EXISTS OPEN_CLOSE varchar(100), ADD IF NOT EXISTS OP_BAL numeric(18,3), ADD IF NOT
  EXISTS OP_DRCR varchar(100), ADD IF NOT EXISTS ORD_DATE date, ADD IF NOT EXISTS ORD_NO varchar(100), ADD IF NOT EXISTS
  OTH_AMT numeric(18,3), ADD IF NOT EXISTS OTH_PER numeric(18,3), ADD IF NOT EXISTS PAGE_NO varchar(100), ADD IF NOT
  EXISTS PAN_NO varchar(100), ADD IF NOT EXISTS PER_1 numeric(18,3), ADD IF NOT EXISTS PER_2 numeric(18,3), ADD IF NOT
  EXISTS PHONE_O varchar(100), ADD IF NOT EXISTS PHONE_R varchar(100), ADD IF NOT EXISTS PM_1 varchar(100), ADD IF NOT
  EXISTS PM_2 varchar(100), ADD IF NOT EXISTS REMARK_1 varchar(100), ADD IF NOT EXISTS REMARK_2 varchar(100), ADD IF NOT
  EXISTS ROUND_OFF numeric(18,3), ADD IF NOT EXISTS ROW_FINISH varchar(100), ADD IF NOT EXISTS SALESMN_CODE int, ADD IF
  NOT EXISTS SGC varchar(100), ADD IF NOT EXISTS SRAL_NO int, ADD IF NOT EXISTS STATE varchar(100), ADD IF NOT EXISTS
  STATUS varchar(100), ADD IF NOT EXISTS STATUS_SUPPLIER varchar(100), ADD IF NOT EXISTS SUB_TOT numeric(18,3), ADD IF
  NOT EXISTS SUR_PER numeric(18,3), ADD IF NOT EXISTS TAXABLE_AMT numeric(18,3), ADD IF NOT EXISTS TAX_RETAIL
  varchar(100), ADD IF NOT EXISTS TCS_AMT numeric(18,3), ADD IF NOT EXISTS TCS_PER numeric(18,3), ADD IF NOT EXISTS
  TDS_PER numeric(18,3), ADD IF NOT EXISTS TIK_UN int, ADD IF NOT EXISTS TO_KGS numeric(18,3), ADD IF NOT EXISTS TO_PCS
  int, ADD IF NOT EXISTS TO_QTY numeric(18,3), ADD IF NOT EXISTS TO_QTY1 numeric(18,3), ADD IF NOT EXISTS TRNS_CODE int,
  ADD IF NOT EXISTS TR_CODE int, ADD IF NOT EXISTS TT_SALE varchar(100), ADD IF NOT EXISTS T_ADD numeric(18,3), ADD IF
  NOT EXISTS T_LESS numeric(18,3), ADD IF NOT EXISTS VIEW_LOG varchar(100), ADD IF NOT EXISTS WEBSITE varchar(100), ADD
  IF NOT EXISTS WEIGHT numeric(18,3);
CREATE TABLE MST_DRAW_BANK (AC_CODE int, AC_NAME varchar(100), CO_PATH varchar(100), MST_CODE int, MST_NAME
  varchar(100));
CREATE TABLE MST_ITG_MAST (CO_PATH varchar(100), GRIT_CODE int, GRIT_NAME varchar(100));
CREATE TABLE MST_STATION (CO_PATH varchar(100), ST_CODE int, ST_NAME varchar(100));
CREATE TABLE MST_TYPE (CO_PATH varchar(100), MST_CODE int, MST_NAME varchar(100));
CREATE TABLE MST_UNIT (CO_PATH varchar(100), UNIT_CODE int, UNIT_NAME varchar(100));
CREATE TABLE T_AGENCY (AC_CODE int, AGCY_NCBILL_NO varchar(100), AL_HEAD1 varchar(100), AL_HEAD2 varchar(100), AMT_1
  numeric(18,3), AMT_2 numeric(18,3), BILL_DATE date, BOOK_NO int, BR_CODE int, CHLN_DATE date, COMMI_AMT numeric(18,3),
  COMMI_PER numeric(18,3), CO_PATH varchar(100), DL_CODE int, DUE_DATE date, DUE_DAYS int, ENT_NO int, FREIGHT
  numeric(18,3), GST_AMT numeric(18,3), GST_PER numeric(18,3), HASTE varchar(100), LOT_NO varchar(100), LR_DATE date,
  LR_NO varchar(100), NCBILL_NO varchar(100), NCCHLN_NO varchar(100), NET_TOT numeric(18,3), OPEN_CLOSE varchar(100),
  ORD_DATE date, ORD_NO varchar(100), OTH_AMT numeric(18,3), OTH_PER numeric(18,3), PER_1 numeric(18,3), PER_2
  numeric(18,3), PM_1 varchar(100), PM_2 varchar(100), REMARK_1 varchar(100), REMARK_2 varchar(100), ROUND_OFF
  numeric(18,3), SGC varchar(100), SRAL_NO int, STATUS varchar(100), STATUS_SUPPLIER varchar(100), ST_CODE int, SUB_TOT
  numeric(18,3), TAXABLE_AMT numeric(18,3), TCS_AMT numeric(18,3), TCS_PER numeric(18,3), TO_KGS numeric(18,3), TO_PCS
  int, TO_QTY numeric(18,3), TO_QTY1 numeric(18,3), TRNS_CODE int, TR_CODE int, T_ADD numeric(18,3), T_LESS
  numeric(18,3), WEIGHT numeric(18,3));
CREATE TABLE T_AGENCY_CASH_RPD (AC_CODE int, AC_NAME varchar(100), ADJUST numeric(18,3), CO_PATH varchar(100), ENT_NO
  int, SP_TYPE varchar(100), TOT_DISC numeric(18,3), XX_ENT int);
CREATE TABLE T_AGENCY_ITEM (CO_PATH varchar(100), ENT_NO int, ITEM_CODE int, IT_AMOUNT numeric(18,3), IT_CUT
  numeric(18,3), IT_DISC1 varchar(100), IT_DISC2 varchar(100), IT_DISC3 varchar(100), IT_DISC4 varchar(100), IT_DISC5
  varchar(100), IT_FLD int, IT_PCS int, IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_RATE numeric(18,3), SR_NO int,
  STOCK_CP varchar(100), TR_CODE int, UNIT_CODE int);
CREATE TABLE T_AGENCY_SL_RETU (ACC_BILL varchar(100), AC_CODE int, BILL_DATE date, CO_PATH varchar(100), DL_CODE int,
  ENT_NO int, LR_NO varchar(100), NCBILL_NO varchar(100), NET_TOT numeric(18,3), OLD_NEW varchar(100), REC_AMT
  numeric(18,3), REC_PAY varchar(100), RG_AMT numeric(18,3), SPO varchar(100), SRAL_NO int, TAXABLE_AMT numeric(18,3),
  TO_PCS int, TO_QTY numeric(18,3), TR_CODE int, XX_ENT int);
CREATE TABLE T_AGENCY_TRANDATA (ACC_PAY varchar(100), AC_CODE int, CO_PATH varchar(100), CR_AMOUNT numeric(18,3),
  DR_AMOUNT numeric(18,3), ENT_DATE date, ENT_NO int, NCBILL_NO varchar(100), OPEN_CLOSE varchar(100), SP_TYPE
  varchar(100), SR_NO int, TR_CODE int);
CREATE TABLE T_CASH_MN (ACC_BILL varchar(100), ACC_PAY varchar(100), AC_CODE int, BILL_DATE date, BILL_NO int, BR_CODE
  int, CB_ENT int, CHQ_CODE int, CHQ_DD_NO varchar(100), CLEAR_DATE date, CO_PATH varchar(100), CR_AMOUNT numeric(18,3),
  DIS_PER1 numeric(18,3), DR_AMOUNT numeric(18,3), ENT_DATE date, ENT_NO int, IT_PCS int, IT_QTY numeric(18,3), LR_NO
  varchar(100), NCBILL_NO varchar(100), NET_TOT numeric(18,3), OPEN_CLOSE varchar(100), ORD_NO varchar(100), PEND
  varchar(100), PER_1 numeric(18,3), REC_AMT numeric(18,3), REC_PAY varchar(100), REMARK_1 varchar(100), REMARK_2
  varchar(100), REMARK_3 varchar(100), RG_AMT numeric(18,3), SPO varchar(100), SP_TYPE varchar(100), SR_NO int,
  TAXABLE_AMT numeric(18,3), TDS_AMT numeric(18,3), TIK_UN int, TO_PCS int, TO_REC_QTY numeric(18,3), TR_CODE int,
  TR_TYPE varchar(100), CHQ_RTN varchar(1));
ALTER TABLE T_CASH_RPD ADD IF NOT EXISTS AC_CODE int, ADD IF NOT EXISTS AC_NAME varchar(100);
CREATE TABLE T_PURCHASE (AC_CODE int, ADD_AMT1 numeric(18,3), ADD_AMT1_HEAD varchar(100), AL_HEAD1 varchar(100),
  AL_HEAD2 varchar(100), AMT_1 numeric(18,3), AMT_2 numeric(18,3), AMT_3 numeric(18,3), AMT_4 numeric(18,3), AMT_5
  numeric(18,3), AMT_6 numeric(18,3), AMT_7 numeric(18,3), BILL_DATE date, BR_CODE int, CESS_AMT numeric(18,3), CESS_PER
  numeric(18,3), CGST_AMT numeric(18,3), CGST_PER numeric(18,3), CHLN_DATE date, CO_CODE int, CO_PATH varchar(100),
  CREATED_BY varchar(100), CREATED_TIME timestamp, DL_CODE int, DUE_DATE date, DUE_DAYS int, EDU_AMT numeric(18,3),
  EDU_PER numeric(18,3), ENT_NO int, EXTRA_ADDLESS varchar(100), FREIGHT numeric(18,3), HASTE varchar(100), IGST_AMT
  numeric(18,3), IGST_PER numeric(18,3), ITC_ELIGI varchar(100), LAST_YEAR varchar(100), LOT_NO varchar(100), LR_DATE
  date, LR_NO varchar(100), MODIFY_BY varchar(100), MODIFY_TIME timestamp, NCBILL_NO varchar(100), NCCHLN_NO
  varchar(100), NET_TOT numeric(18,3), ON_TDS_AMT numeric(18,3), OPEN_CLOSE varchar(100), ORD_DATE date, ORD_NO
  varchar(100), OTH_TR_CODE int, PER_1 numeric(18,3), PER_2 numeric(18,3), PER_3 numeric(18,3), PER_4 numeric(18,3),
  PER_5 numeric(18,3), PER_6 numeric(18,3), PER_7 numeric(18,3), PM_1 varchar(100), PM_2 varchar(100), PM_3
  varchar(100), PM_4 varchar(100), PM_5 varchar(100), PM_6 varchar(100), PM_7 varchar(100), RD_AMT1 numeric(18,3),
  REMARK_1 varchar(100), REMARK_2 varchar(100), ROUND_OFF numeric(18,3), RVRS_CHRG_AMT numeric(18,3), RVRS_CHRG_YN
  varchar(100), R_CON_DATE date, SEND_ENTNO int, SGC varchar(100), SGST_AMT numeric(18,3), SGST_PER numeric(18,3),
  SL_BILLNO varchar(100), SRAL_NO int, STATUS varchar(100), ST_CODE int, SUB_TOT numeric(18,3), TAXABLE_AMT
  numeric(18,3), TCS_AMT numeric(18,3), TCS_PER numeric(18,3), TDS_AMT numeric(18,3), TDS_CODE int, TDS_PER
  numeric(18,3), TO_KGS numeric(18,3), TO_PCS int, TO_QTY numeric(18,3), TO_QTY1 numeric(18,3), TRNS_CODE int, TR_CODE
  int, TY_CODE int, T_ADD numeric(18,3), T_LESS numeric(18,3), T_TDS_AMT numeric(18,3), T_TDS_PER numeric(18,3), WEIGHT
  numeric(18,3), XX_ENTNO int);
CREATE TABLE T_PUR_ITEM (CO_PATH varchar(100), ENT_NO int, ITEM_CODE int, IT_DISC1 varchar(100), IT_PCS int, IT_QTY
  numeric(18,3), IT_RATE numeric(18,3));
CREATE TABLE T_PU_ITEM (CO_PATH varchar(100), DISC_AMT1 numeric(18,3), DISC_AMT2 numeric(18,3), DISC_AMT5
  numeric(18,3), ENT_NO int, ITEM_CODE int, IT_AMOUNT numeric(18,3), IT_CUT numeric(18,3), IT_DISC1 varchar(100),
  IT_DISC2 varchar(100), IT_DISC3 varchar(100), IT_FLD int, IT_KGS numeric(18,3), IT_NET_AMOUNT numeric(18,3), IT_PCS
  int, IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_RATE numeric(18,3), SR_NO int, VAT_AMT1 numeric(18,3), VAT_AMT2
  numeric(18,3));
CREATE TABLE T_PU_RETU (AC_CODE int, BILL_DATE date, CO_PATH varchar(100), ENT_NO int, NCBILL_NO varchar(100), TR_CODE
  int);
ALTER TABLE T_SALES ADD IF NOT EXISTS AMT_1 numeric(18,3), ADD IF NOT EXISTS AMT_6 numeric(18,3), ADD IF NOT EXISTS
  BILL_NO int, ADD IF NOT EXISTS BRKCOMMI_PER numeric(18,3), ADD IF NOT EXISTS IGST_AMT numeric(18,3), ADD IF NOT EXISTS
  LR_NO varchar(100), ADD IF NOT EXISTS MODIFY_BY varchar(100), ADD IF NOT EXISTS MODIFY_TIME timestamp, ADD IF NOT
  EXISTS NCCHLN_NO varchar(100), ADD IF NOT EXISTS ON_TDS_AMT numeric(18,3), ADD IF NOT EXISTS PER_4 numeric(18,3), ADD
  IF NOT EXISTS PM_4 varchar(100), ADD IF NOT EXISTS SEND_ENTNO int, ADD IF NOT EXISTS STATUS varchar(100), ADD IF NOT
  EXISTS TO_QTY1 numeric(18,3);
CREATE TABLE T_SLR_ITEM (CO_PATH varchar(100), ENT_NO int, ITEM_CODE int, IT_DISC1 varchar(100), IT_PCS int, IT_QTY
  numeric(18,3), IT_RATE numeric(18,3));
ALTER TABLE T_SL_ITEM ADD IF NOT EXISTS DIS_PER1 numeric(18,3), ADD IF NOT EXISTS IT_DISC2 varchar(100), ADD IF NOT
  EXISTS IT_KGS numeric(18,3), ADD IF NOT EXISTS RD_AMT1 numeric(18,3);
CREATE TABLE T_SL_RETU (AC_CODE int, BILL_DATE date, CO_PATH varchar(100), ENT_NO int, NCBILL_NO varchar(100), TR_CODE
  int);
ALTER TABLE T_TRANDATA ADD CHQ_DD_NO varchar(100), ADD REMARK_3 varchar(100), ADD CLEAR_DATE date, ADD IF NOT EXISTS ACC_PAY varchar(100), ADD IF NOT EXISTS OPEN_CLOSE varchar(100), ADD IF NOT
  EXISTS REMARK_1 varchar(100), ADD IF NOT EXISTS SR_NO int, ADD IF NOT EXISTS TDS_AMT numeric(18,3);
CREATE TABLE T_UNADJUST (ACC_BILL varchar(100), AC_CODE int, CO_PATH varchar(100), ENT_NO int, NCSRAL_NO varchar(100),
  REC_AMT numeric(18,3), REC_DATE date, REMARK_1 varchar(100), REMARK_2 varchar(100), STATUS varchar(100), TR_CODE int);
ALTER TABLE I_JOB_RECEIPT ADD BR_CODE int;
CREATE TABLE T_AGENCY_CASH_MN (LIKE T_CASH_MN);
ALTER TABLE T_AGENCY_CASH_MN ADD SUP_CODE int, ADD COMMI_PAID varchar(1), ADD ONCOMMI_AMT numeric(18,3), ADD NEWCBFORM varchar(1);
ALTER TABLE T_AGENCY_CASH_RPD ADD NEW varchar(1), ADD INVOICE varchar(100), ADD BILL_AMT numeric(18,3);
CREATE TABLE T_OS_BILL (LIKE T_CASH_MN);
CREATE TABLE T_AGENCY_OS_BILL (LIKE T_CASH_MN);
CREATE TABLE T_JV_GST_BILL (LIKE T_CASH_RPD);
CREATE TABLE I_AGENCY_SL_ORD_IT (LIKE I_SL_ORD_IT);
ALTER TABLE T_AGENCY_ITEM ADD XX_ENT_NO int, ADD XX_SR_NO int;
ALTER TABLE I_MILL_IT ADD SRAL_NO int, ADD SH_TG numeric(18,3), ADD SHORT_QTY numeric(18,3), ADD REC_QTY numeric(18,3);
-- The mill challans: APP_VW_PROCESS_STOCK_DTL takes all their columns beside its own, so they hold
-- none of its names.
CREATE TABLE I_MILL_CH (CO_PATH varchar(100), ENT_NO int, CHLN_NO int, NCCHLN_NO varchar(100), CHLN_DATE date, AC_CODE int,
  PU_CODE int, ITEM_CODE int, ISS_PCS int, ISS_QTY numeric(18,3), ISS_KGS numeric(18,3), PU_RATE numeric(18,3), PU_BILLNO varchar(100),
  PU_AMOUNT numeric(18,3), JOB_RATE numeric(18,3), LOT_NO varchar(100), LR_NO varchar(100), TRANSPORT varchar(100), MASTER_NAME
  varchar(100), REMARK_1 varchar(100), REMARK_2 varchar(100), REC_PCS int, REC_QTY numeric(18,3), BAL_PCS int, BAL_QTY
  numeric(18,3), PENDING varchar(1));
CREATE TABLE I_MILL_DT (LIKE I_MILL_GP);
-- The views name one table's columns under several aliases: every bill, entry and ledger table takes
-- every column that any of them is read with. Those that a query reads beside another table's
-- columns without a prefix keep only their own (the agency bill receipts read T_AGENCY_CASH_MN's
-- COMMI_AMT and AMT_1 to AMT_7 beside T_AGENCY_CASH_RPD).
DO $$ DECLARE t record; c record; BEGIN
  FOR t IN SELECT table_name FROM information_schema.tables WHERE table_schema = 'public' AND table_type = 'BASE TABLE'
    AND table_name ~ '^(t|i)_' AND table_name NOT IN ('i_mill_it', 'i_mill_ch', 't_agency_cash_rpd', 'i_sl_challan', 'i_sl_ch_it', 't_sales', 't_sl_item', 't_trandata',
      'i_sl_order', 'i_sl_ord_it') LOOP
    FOR c IN SELECT DISTINCT ON (column_name) column_name, data_type FROM information_schema.columns
      WHERE table_schema = 'public' AND table_name ~ '^(t|i)_' AND column_name NOT IN
        (SELECT column_name FROM information_schema.columns WHERE table_name = t.table_name) LOOP
      EXECUTE format('ALTER TABLE %I ADD %I %s', t.table_name, c.column_name, c.data_type);
    END LOOP;
  END LOOP; END $$;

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
INSERT INTO MST_ACG_MAST VALUES (1, 'BOOKS', 'B', 1), (2, 'SUNDRY DEBTORS', 'D', 2), (3, 'BROKERS', 'B', 3), (48, 'SUNDRY CREDITORS', 'C', 48),
  (4, 'SALES ACCOUNTS', 'P', 4), (5, 'PURCHASE ACCOUNTS', 'P', 5);
INSERT INTO MST_AC_MAST (CO_PATH, AC_CODE, AC_NAME, GRAC_CODE, ST_CODE, BR_CODE, ADD_1, MOBILE, NW_GST_NO, STATE_CODE, MN_UND, MN_CODE, AC_ID) VALUES
  ('A01', 1, 'SALES BOOK', 1, 1, 0, '', '', '', '24', 'M', 1, 'B1'),
  ('A01', 2, 'CASH BOOK', 1, 1, 0, '', '', '', '24', 'M', 2, 'B2'),
  ('A01', 101, 'KRISHNA TRADERS', 2, 1, 201, 'RING ROAD, SURAT', '9825011111', '24AAKCK1111A1Z1', '24', 'M', 101, 'P101'),
  ('A01', 102, 'MAHALAXMI SAREES', 2, 2, 201, 'MG ROAD, MUMBAI', '9820022222', '27AAMCM2222B1Z2', '27', 'M', 102, 'P102'),
  ('A01', 201, 'RAMESH BROKER', 3, 1, 0, 'SURAT', '9825033333', '', '24', 'M', 201, 'B201'),
  ('B01', 1, 'SALES BOOK', 1, 1, 0, '', '', '', '24', 'M', 1, 'B1'),
  ('B01', 101, 'KRISHNA TRADERS', 2, 1, 0, 'RING ROAD, SURAT', '9825011111', '24AAKCK1111A1Z1', '24', 'M', 101, 'P101'),
  ('A01', 103, 'SHREE TEXTILE MILLS', 48, 1, 201, 'SACHIN GIDC, SURAT', '9825044444', '24AASCS4444D1Z4', '24', 'M', 103, 'P103'),
  ('A01', 104, 'GANESH YARN SUPPLIERS', 48, 1, 201, 'UDHNA, SURAT', '9825055555', '24AAGCG5555E1Z5', '24', 'M', 104, 'P104'),
  ('A01', 150, 'PURCHASE BOOK', 5, 1, 0, '', '', '', '24', 'M', 150, 'B150');
UPDATE MST_AC_MAST SET GRAC_CODE = 4 WHERE AC_NAME = 'SALES BOOK';
UPDATE MST_AC_MAST SET BOOK_CD = CASE AC_NAME WHEN 'SALES BOOK' THEN 'SL' WHEN 'CASH BOOK' THEN 'CB' WHEN 'PURCHASE BOOK' THEN 'PU' ELSE '' END;
INSERT INTO MST_TR_PORT VALUES ('A01', 1, 'VRL LOGISTICS', 'RING ROAD', 'SURAT', '0261-2400001'), ('A01', 2, 'PATEL ROADWAYS', 'SAHARA DARWAJA', 'SURAT', '0261-2400002'),
  ('B01', 1, 'VRL LOGISTICS', 'RING ROAD', 'SURAT', '0261-2400001');
INSERT INTO MST_IT_MAST VALUES ('A01', 11, 'DIESEL', 1, '2710', 1, 90.50, 92.00, 1000, 0),
  ('A01', 12, 'RAYON 60 GSM', 2, '5408', 2, 45.00, 48.00, 500, 20), ('B01', 11, 'DIESEL', 1, '2710', 1, 90.50, 92.00, 800, 0);
INSERT INTO I_SL_CHALLAN (CO_PATH, ENT_NO, TR_CODE, NCCHLN_NO, CHLN_NO, CHLN_DATE, BILL_DATE, AC_CODE, TRNS_CODE, TO_QTY, SUB_TOT, NET_TOT, SGC, HASTE)
  VALUES ('A01', 1, 101, '1', 1, '2025-05-02', '2025-05-02', 101, 1, 100, 9050, 9050, 'F', '9825000001');
INSERT INTO I_SL_CH_IT (CO_PATH, TR_TYPE, ENT_NO, SR_NO, TR_CODE, ITEM_CODE, IT_QTY, IT_RATE, IT_AMOUNT, UNIT_CODE, STOCK_CP)
  VALUES ('A01', 'SL', 1, 1, 101, 11, 100, 90.50, 9050, 2, 'P');
-- A sales bill of the current year with its item and its ledger row, for the sales reports.
INSERT INTO MST_AC_MAST (CO_PATH, AC_CODE, AC_NAME, GRAC_CODE, ST_CODE, BR_CODE, MN_UND, MN_CODE, BOOK_CD) VALUES ('A01', 0, '-', 1, 0, 0, 'M', 0, '');
INSERT INTO MST_AC_MAIN_MAST SELECT AC_CODE, AC_NAME, CO_PATH FROM MST_AC_MAST;
INSERT INTO MST_STATION VALUES ('A01', 0, '-'), ('A01', 1, 'SURAT'), ('A01', 2, 'MUMBAI'), ('B01', 1, 'SURAT');
INSERT INTO MST_UNIT VALUES ('A01', 1, 'MTRS'), ('A01', 2, 'PCS');
INSERT INTO MST_DRAW_BANK (CO_PATH, MST_CODE, MST_NAME) VALUES ('A01', 1, 'STATE BANK OF INDIA');
INSERT INTO MST_TYPE VALUES ('A01', 0, 'GST'), ('B01', 0, 'GST');
INSERT INTO MST_ITG_MAST VALUES ('A01', 1, 'FUEL'), ('A01', 2, 'FABRIC'), ('B01', 1, 'FUEL');
INSERT INTO T_SALES (CO_PATH, CO_CODE, ENT_NO, TR_CODE, BILL_NO, NCBILL_NO, BILL_DATE, AC_CODE, DL_CODE, BR_CODE, ST_CODE, TRNS_CODE, TY_CODE,
  TO_PCS, TO_QTY, SUB_TOT, TAXABLE_AMT, SGST_PER, CGST_PER, SGST_AMT, CGST_AMT, IGST_AMT, TCS_AMT, NET_TOT, T_ADD, T_LESS, LR_NO, LR_DATE, LOT_NO, REMARK_1)
  SELECT 'A01', 1, 1, 1, 1, '1', FROM_DATE + 30, 101, 0, 201, 1, 1, 0, 20, 100, 9000, 9000, 2.5, 2.5, 225, 225, 0, 0, 9450, 0, 0, 'LR1', FROM_DATE + 30, '', ''
  FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_SL_ITEM (CO_PATH, ENT_NO, SR_NO, TR_CODE, TR_TYPE, NCBILL_NO, BILL_DATE, ITEM_CODE, IT_PCS, IT_QTY, IT_RATE, IT_AMOUNT, HSN_CODE, IT_FLD)
  SELECT 'A01', 1, 1, 1, 'SL', '1', FROM_DATE + 30, 12, 20, 100, 90, 9000, '5408', 0 FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_TRANDATA (CO_PATH, CO_CODE, ENT_NO, ENT_DATE, TR_TYPE, SR_NO, NCBILL_NO, TR_CODE, AC_CODE, DR_AMOUNT, CR_AMOUNT, SP_TYPE, PEND, BILL_NO)
  SELECT 'A01', 1, 1, FROM_DATE + 30, 'SL', 0, '1', 1, 101, 9450, 0, '1SL', 'P', 1 FROM J_COMPANY WHERE CO_PATH = 'A01';

-- The sales book's side of the sample bill, and the year's other entries: a purchase, a payment on
-- account, a mill challan with its process bill, a job work issue, a sales order, and an agency bill
-- (entry 50) with its order, its receipt and their ledger.
INSERT INTO T_TRANDATA (CO_PATH, CO_CODE, ENT_NO, ENT_DATE, TR_TYPE, SR_NO, NCBILL_NO, TR_CODE, AC_CODE, DR_AMOUNT, CR_AMOUNT, SP_TYPE, PEND, BILL_NO)
  SELECT 'A01', 1, 1, FROM_DATE + 30, 'SL', 1, '1', 1, 1, 0, 9450, '1SL', 'P', 1 FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_PURCHASE (CO_PATH, CO_CODE, ENT_NO, TR_CODE, SRAL_NO, NCBILL_NO, BILL_DATE, AC_CODE, DL_CODE, BR_CODE, ST_CODE, TRNS_CODE, TY_CODE,
  TO_PCS, TO_QTY, SUB_TOT, TAXABLE_AMT, SGST_PER, CGST_PER, SGST_AMT, CGST_AMT, IGST_AMT, NET_TOT, OPEN_CLOSE, LR_NO, LR_DATE, LOT_NO)
  SELECT 'A01', 1, 1, 150, 1, 'P-1', FROM_DATE + 10, 104, 0, 201, 1, 1, 0, 10, 200, 9000, 9000, 2.5, 2.5, 225, 225, 0, 9450, 'O', 'LR7', FROM_DATE + 10, '12.5'
  FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_PU_ITEM (CO_PATH, ENT_NO, SR_NO, ITEM_CODE, IT_PCS, IT_QTY, IT_RATE, IT_AMOUNT, IT_CUT, IT_FLD, IT_DISC1, IT_DISC2)
  VALUES ('A01', 1, 1, 12, 10, 200, 45, 9000, 20, 0, '', 'GREY');
INSERT INTO T_TRANDATA (CO_PATH, CO_CODE, ENT_NO, ENT_DATE, TR_TYPE, SR_NO, NCBILL_NO, TR_CODE, AC_CODE, DR_AMOUNT, CR_AMOUNT, SP_TYPE, PEND, BILL_NO)
  SELECT 'A01', 1, 1, FROM_DATE + 10, 'PU', 0, 'P-1', 150, 104, 0, 9450, '1PU', 'P', 1 FROM J_COMPANY WHERE CO_PATH = 'A01'
  UNION ALL SELECT 'A01', 1, 1, FROM_DATE + 10, 'PU', 1, 'P-1', 150, 150, 9450, 0, '1PU', 'P', 1 FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_CASH_MN (CO_PATH, ENT_NO, TR_CODE, AC_CODE, BR_CODE, ENT_DATE, BILL_NO, REC_PAY, ACC_BILL, REC_AMT, CHQ_RTN, CHQ_DD_NO,
  CLEAR_DATE, CHQ_CODE, REMARK_1, REMARK_2)
  SELECT 'A01', 1, 2, 101, 201, FROM_DATE + 40, 1, 'R', 'A', 5000, 'N', '123456', FROM_DATE + 40, 1, 'ON ACCOUNT', '' FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_TRANDATA (CO_PATH, CO_CODE, ENT_NO, ENT_DATE, TR_TYPE, SR_NO, NCBILL_NO, TR_CODE, AC_CODE, DR_AMOUNT, CR_AMOUNT, SP_TYPE, CHQ_DD_NO, BILL_NO)
  SELECT 'A01', 1, 1, FROM_DATE + 40, 'CB', 0, '1', 2, 101, 0, 5000, '1CB', '123456', 1 FROM J_COMPANY WHERE CO_PATH = 'A01'
  UNION ALL SELECT 'A01', 1, 1, FROM_DATE + 40, 'CB', 1, '1', 2, 2, 5000, 0, '1CB', '123456', 1 FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO I_MILL_CH (CO_PATH, ENT_NO, CHLN_NO, NCCHLN_NO, CHLN_DATE, AC_CODE, PU_CODE, ITEM_CODE, ISS_PCS, ISS_QTY, ISS_KGS, PU_RATE, PU_BILLNO,
  PU_AMOUNT, JOB_RATE, LOT_NO, LR_NO, TRANSPORT, MASTER_NAME, REMARK_1, REMARK_2, REC_PCS, REC_QTY, BAL_PCS, BAL_QTY, PENDING)
  SELECT 'A01', 1, 1, 'M-1', FROM_DATE + 15, 103, 104, 12, 10, 200, 30, 45, 'P-1', 9000, 5, 'L1', 'LR8', 'VRL LOGISTICS', '', '', '', 10, 190, 0, 10, 'P'
  FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO I_MILL_DT (CO_PATH, ENT_NO, SR_NO, IT_PCS, IT_QTY, REC_QTY) VALUES ('A01', 1, 1, 10, 200, 190);
INSERT INTO I_MILL_GP (CO_PATH, ENT_NO, TR_CODE, AC_CODE, BR_CODE, SRAL_NO, NCBILL_NO, BILL_DATE, IT_PCS, REC_QTY, NET_TOT, OPEN_CLOSE)
  SELECT 'A01', 1, 150, 103, 201, 1, 'J-1', FROM_DATE + 25, 10, 190, 1000, 'O' FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO I_MILL_IT (CO_PATH, ENT_NO, AC_CODE, CHLN_DATE, ITEM_CODE, IT_PCS, REC_QTY, REC_KGS, SND_ENTNO, SND_QTY)
  SELECT 'A01', 1, 103, FROM_DATE + 25, 12, 10, 190, 28, 1, 200 FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO I_JOB_ISSUE (CO_PATH, ENT_NO, NO_SR, CHLN_NO, NCCHLN_NO, CHLN_DATE, AC_CODE, BR_CODE, TR_CODE, PU_CODE, ITEM_CODE, ISS_PCS, ISS_QTY,
  JOB_RATE, IT_CUT, LAST_YEAR, REMARK_1, REMARK_2)
  SELECT 'A01', 1, 1, 1, 'JW-1', FROM_DATE + 20, 103, 201, 150, 104, 12, 5, 100, 4, 20, 'N', 'DYEING', '' FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO I_SL_ORDER (CO_PATH, ENT_NO, TR_CODE, NCBILL_NO, BILL_DATE, AC_CODE, DL_CODE, BR_CODE, ST_CODE, TRNS_CODE, TY_CODE, TO_PCS, TO_QTY,
  SUB_TOT, NET_TOT, OPEN_CLOSE, SGC)
  SELECT 'A01', 1, 1, 'O-1', FROM_DATE + 5, 102, 0, 201, 2, 1, 0, 10, 50, 4600, 4600, 'O', 'F' FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO I_SL_ORD_IT (CO_PATH, ENT_NO, SR_NO, TR_CODE, TR_TYPE, NCBILL_NO, BILL_DATE, ITEM_CODE, IT_DISC1, IT_DISC2, IT_PCS, IT_QTY, IT_RATE,
  IT_AMOUNT, UNIT_CODE, STOCK_CP, SGC)
  SELECT 'A01', 1, 1, 1, 'SO', 'O-1', FROM_DATE + 5, 11, 'RED', '', 10, 50, 92, 4600, 1, 'P', 'F' FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_AGENCY (CO_PATH, ENT_NO, TR_CODE, SRAL_NO, NCBILL_NO, BILL_DATE, AC_CODE, DL_CODE, BR_CODE, ST_CODE, TRNS_CODE, LOT_NO, LR_NO,
  TO_PCS, TO_QTY, SUB_TOT, TAXABLE_AMT, TCS_AMT, T_LESS, AMT_2, NET_TOT, COMMI_PER, COMMI_AMT, OPEN_CLOSE)
  SELECT 'A01', 50, 1, 1, 'A-1', FROM_DATE + 35, 101, 104, 201, 1, 1, '12.5', 'LR9', 20, 400, 20000, 20000, 0, 0, 1000, 21000, 2, 400, 'O'
  FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_AGENCY_ITEM (CO_PATH, ENT_NO, SR_NO, TR_CODE, ITEM_CODE, IT_PCS, IT_QTY, IT_QTY1, IT_RATE, IT_AMOUNT, IT_CUT, IT_FLD, UNIT_CODE,
  XX_ENT_NO, XX_SR_NO) VALUES ('A01', 50, 1, 1, 12, 20, 400, 0, 50, 20000, 20, 0, 1, 1, 1);
INSERT INTO T_TRANDATA (CO_PATH, CO_CODE, ENT_NO, ENT_DATE, TR_TYPE, SR_NO, NCBILL_NO, TR_CODE, AC_CODE, DR_AMOUNT, CR_AMOUNT, SP_TYPE, PEND, BILL_NO)
  SELECT 'A01', 1, 50, FROM_DATE + 35, 'AG', 0, 'A-1', 1, 101, 21000, 0, '1SL', 'P', 1 FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO I_AGENCY_SL_ORDER (CO_PATH, ENT_NO, AC_CODE, BR_CODE, DL_CODE, BILL_DATE, ORD_DATE, NCBILL_NO, LOT_NO, OPEN_CLOSE, REMARK_1, REMARK_2)
  SELECT 'A01', 1, 101, 201, 104, FROM_DATE + 30, FROM_DATE + 30, 'AO-1', 'L2', 'O', '', '' FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO I_AGENCY_SL_ORD_IT (CO_PATH, ENT_NO, SR_NO, TR_CODE, TR_TYPE, NCBILL_NO, BILL_DATE, ITEM_CODE, IT_PCS, IT_QTY, IT_RATE, IT_AMOUNT, UNIT_CODE)
  SELECT 'A01', 1, 1, 1, 'AO', 'AO-1', FROM_DATE + 30, 12, 30, 600, 50, 30000, 1 FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_AGENCY_CASH_MN (CO_PATH, ENT_NO, TR_CODE, AC_CODE, SUP_CODE, SRAL_NO, REC_DATE, ENT_DATE, REC_AMT, REC_PAY, ACC_BILL, COMMI_PER,
  COMMI_AMT, GST_AMT, ONCOMMI_AMT, COMMI_PAID, OPEN_CLOSE, REMARK_1, NEWCBFORM, AMT_1, AMT_2, AMT_3, AMT_4, AMT_5, AMT_6, AMT_7)
  SELECT 'A01', 1, 2, 101, 104, 1, FROM_DATE + 45, FROM_DATE + 45, 10000, 'V', 'B', 2, 200, 0, 10000, 'N', 'O', 'CHQ 556677', 'Y', 0, 0, 0, 0, 0, 0, 0
  FROM J_COMPANY WHERE CO_PATH = 'A01';
INSERT INTO T_AGENCY_CASH_RPD (CO_PATH, ENT_NO, SP_TYPE, XX_ENT, ADJUST, TOT_DISC, NEW, INVOICE, BILL_AMT, AC_CODE, AC_NAME)
  VALUES ('A01', 1, '1SL', 50, 10000, 500, 'N', 'A-1', 21000, 101, 'KRISHNA TRADERS');
INSERT INTO T_AGENCY_TRANDATA (CO_PATH, ENT_NO, SR_NO, AC_CODE, TR_CODE, TR_TYPE, ENT_DATE, NCBILL_NO, DR_AMOUNT, CR_AMOUNT, SP_TYPE, ACC_PAY, PEND,
  OPEN_CLOSE, REMARK_1, REMARK_2, CHQ_DD_NO)
  SELECT 'A01', 50, 0, 101, 1, 'SL', FROM_DATE + 35, 'A-1', 21000, 0, '1SL', 'A', 'P', 'O', '', '', '' FROM J_COMPANY WHERE CO_PATH = 'A01'
  UNION ALL SELECT 'A01', 1, 0, 101, 2, 'CB', FROM_DATE + 45, '1', 0, 10000, '1CB', 'A', '', 'O', 'CHQ 556677', '', '556677'
  FROM J_COMPANY WHERE CO_PATH = 'A01'
  UNION ALL SELECT 'A01', 60, 0, 101, 2, 'JV', FROM_DATE + 50, 'V-1', 500, 0, '1VOU', 'A', '', 'P', 'ADVANCE', '', ''
  FROM J_COMPANY WHERE CO_PATH = 'A01';

-- Host views that the reports read: the challans and their items with their names, and the sales
-- bills outstanding, less what receipts adjusted against them (T_CASH_RPD).
CREATE VIEW VW_I_SL_CHALLAN AS SELECT A.*, P.AC_NAME AS P_NAME, B.AC_NAME AS BOOK, S.ST_NAME, T.TRNS_NAME
  FROM I_SL_CHALLAN A LEFT JOIN MST_AC_MAST P ON A.CO_PATH = P.CO_PATH AND A.AC_CODE = P.AC_CODE
  LEFT JOIN MST_AC_MAST B ON A.CO_PATH = B.CO_PATH AND A.TR_CODE = B.AC_CODE
  LEFT JOIN MST_STATION S ON P.CO_PATH = S.CO_PATH AND P.ST_CODE = S.ST_CODE
  LEFT JOIN MST_TR_PORT T ON A.CO_PATH = T.CO_PATH AND A.TRNS_CODE = T.TRNS_CODE;
CREATE VIEW VW_I_SL_CH_IT AS SELECT A.*, I.ITEM_NAME FROM I_SL_CH_IT A
  LEFT JOIN MST_IT_MAST I ON A.CO_PATH = I.CO_PATH AND A.ITEM_CODE = I.ITEM_CODE;
CREATE VIEW APP_EVRARO_VW_OS_SALES_ALL AS SELECT 'N' AS OLD_NEW, 0.00 AS JV_ADLS, A.TR_CODE, C.AC_NAME AS PARTY, A.ENT_NO,
  A.BILL_DATE, E.AC_NAME AS BROKER, A.NCBILL_NO, Z.CO_SHORT, A.NET_TOT, COALESCE(R.PAID_AMT, 0) AS PAID_AMT,
  0.00 AS SALERTN_AMT, COALESCE(R.DISC_AMT, 0) AS DISC_AMT, A.NET_TOT - COALESCE(R.PAID_AMT, 0) - COALESCE(R.DISC_AMT, 0) AS BAL_AMT,
  O.PEND, B.AC_NAME AS BOOK, Z.FROM_YEAR_INT, A.OPEN_CLOSE, A.CO_PATH, S.ST_NAME AS CITY, current_date - A.BILL_DATE AS OS_DAYS
  FROM T_SALES A JOIN J_COMPANY Z ON A.CO_PATH = Z.CO_PATH
  JOIN MST_AC_MAST C ON A.CO_PATH = C.CO_PATH AND A.AC_CODE = C.AC_CODE
  LEFT JOIN MST_AC_MAST B ON A.CO_PATH = B.CO_PATH AND A.TR_CODE = B.AC_CODE
  LEFT JOIN MST_AC_MAST E ON A.CO_PATH = E.CO_PATH AND A.BR_CODE = E.AC_CODE
  LEFT JOIN MST_STATION S ON C.CO_PATH = S.CO_PATH AND C.ST_CODE = S.ST_CODE
  LEFT JOIN T_TRANDATA O ON A.CO_PATH = O.CO_PATH AND A.ENT_NO = O.ENT_NO AND O.SR_NO = 0 AND O.SP_TYPE = '1SL'
  LEFT JOIN (SELECT CO_PATH, XX_ENT, SUM(ADJUST) AS PAID_AMT, SUM(TOT_DISC) AS DISC_AMT FROM T_CASH_RPD WHERE SP_TYPE = '1SL'
    GROUP BY CO_PATH, XX_ENT) R ON A.CO_PATH = R.CO_PATH AND A.ENT_NO = R.XX_ENT;

-- Purchase (1PU) and process, mill job, (1JB) bills outstanding, less what payments adjusted against
-- them, in the shape of the sales one; each host view takes its kind.
CREATE VIEW APP_VW_OS_BILLS AS SELECT A.SP_TYPE, 'N' AS OLD_NEW, 0.00 AS JV_ADLS, A.TR_CODE, C.AC_NAME AS PARTY, A.ENT_NO,
  A.BILL_DATE, E.AC_NAME AS BROKER, A.NCBILL_NO, Z.CO_SHORT, A.NET_TOT, COALESCE(R.PAID_AMT, 0) AS PAID_AMT,
  0.00 AS SALERTN_AMT, COALESCE(R.DISC_AMT, 0) AS DISC_AMT, A.NET_TOT - COALESCE(R.PAID_AMT, 0) - COALESCE(R.DISC_AMT, 0) AS BAL_AMT,
  'P' AS PEND, B.AC_NAME AS BOOK, Z.FROM_YEAR_INT, A.OPEN_CLOSE, A.CO_PATH
  FROM (SELECT '1PU' AS SP_TYPE, CO_PATH, ENT_NO, TR_CODE, AC_CODE, BR_CODE, BILL_DATE, NCBILL_NO, NET_TOT, OPEN_CLOSE FROM T_PURCHASE
    UNION ALL SELECT '1JB', CO_PATH, ENT_NO, TR_CODE, AC_CODE, BR_CODE, BILL_DATE, NCBILL_NO, CAST(NET_TOT AS numeric(18,3)), OPEN_CLOSE
    FROM I_MILL_GP) A
  JOIN J_COMPANY Z ON A.CO_PATH = Z.CO_PATH
  JOIN MST_AC_MAST C ON A.CO_PATH = C.CO_PATH AND A.AC_CODE = C.AC_CODE
  LEFT JOIN MST_AC_MAST B ON A.CO_PATH = B.CO_PATH AND A.TR_CODE = B.AC_CODE
  LEFT JOIN MST_AC_MAST E ON A.CO_PATH = E.CO_PATH AND A.BR_CODE = E.AC_CODE
  LEFT JOIN (SELECT CO_PATH, SP_TYPE, XX_ENT, SUM(ADJUST) AS PAID_AMT, SUM(TOT_DISC) AS DISC_AMT FROM T_CASH_RPD
    GROUP BY CO_PATH, SP_TYPE, XX_ENT) R ON A.CO_PATH = R.CO_PATH AND A.SP_TYPE = R.SP_TYPE AND A.ENT_NO = R.XX_ENT;
CREATE VIEW APP_EVRARO_VW_OS_PURCHASE_ALL AS SELECT * FROM APP_VW_OS_BILLS WHERE SP_TYPE = '1PU';
CREATE VIEW APP_EVRARO_VW_OS_PROCESS_ALL AS SELECT * FROM APP_VW_OS_BILLS WHERE SP_TYPE = '1JB';

-- Cash and bank entries with their names, for the textile payments and the agency commission.
CREATE VIEW APP_VW_T_CASH_MN AS SELECT A.ENT_NO, P.AC_NAME, B.AC_NAME AS BOOK, R.AC_NAME AS BRK_NAME, A.CO_PATH,
  A.ENT_DATE AS REC_DATE, A.BILL_NO AS SRAL_NO, A.REC_PAY, A.CHQ_RTN, A.REC_AMT, A.ACC_BILL, A.REMARK_1, A.REMARK_2,
  A.CHQ_DD_NO AS CHQ_NO, A.CLEAR_DATE AS CHQ_DATE, K.MST_NAME AS PBANK
  FROM T_CASH_MN A JOIN MST_AC_MAST P ON A.CO_PATH = P.CO_PATH AND A.AC_CODE = P.AC_CODE
  LEFT JOIN MST_AC_MAST B ON A.CO_PATH = B.CO_PATH AND A.TR_CODE = B.AC_CODE
  LEFT JOIN MST_AC_MAST R ON A.CO_PATH = R.CO_PATH AND A.BR_CODE = R.AC_CODE
  LEFT JOIN MST_DRAW_BANK K ON A.CO_PATH = K.CO_PATH AND A.CHQ_CODE = K.MST_CODE;
CREATE VIEW APP_VW_T_AGENCY_CASH_MN AS SELECT A.OPEN_CLOSE, A.COMMI_PAID, A.REC_PAY, Z.FROM_YEAR_INT, A.CO_PATH, A.ENT_NO,
  A.SRAL_NO, S.AC_NAME AS SUPPLIER, C.AC_NAME AS BUYER, A.REMARK_1, A.REC_AMT, A.COMMI_PER, A.COMMI_AMT, A.REC_DATE,
  A.GST_AMT, A.ONCOMMI_AMT
  FROM T_AGENCY_CASH_MN A JOIN J_COMPANY Z ON A.CO_PATH = Z.CO_PATH
  JOIN MST_AC_MAST C ON A.CO_PATH = C.CO_PATH AND A.AC_CODE = C.AC_CODE
  LEFT JOIN MST_AC_MAST S ON A.CO_PATH = S.CO_PATH AND A.SUP_CODE = S.AC_CODE;
-- The agency ledger: its entries with the account, book and company names.
CREATE VIEW APP_VW_T_AGENCY_TRANDATA AS SELECT A.SR_NO, A.AC_CODE, C.AC_NAME, A.ENT_NO, Z.FROM_YEAR_INT, A.CO_PATH, Z.CO_SHORT,
  B.AC_NAME AS BOOK, A.NCBILL_NO, A.REMARK_1, A.REMARK_2, A.DR_AMOUNT, A.CR_AMOUNT, A.PEND, A.ENT_DATE, A.TR_TYPE, A.ACC_PAY,
  A.TR_CODE, A.CHQ_DD_NO
  FROM T_AGENCY_TRANDATA A JOIN J_COMPANY Z ON A.CO_PATH = Z.CO_PATH
  JOIN MST_AC_MAST C ON A.CO_PATH = C.CO_PATH AND A.AC_CODE = C.AC_CODE
  LEFT JOIN MST_AC_MAST B ON A.CO_PATH = B.CO_PATH AND A.TR_CODE = B.AC_CODE;

-- Finished stock of each item: the opening of the item master, then quantities, pieces and kilograms
-- in and out (RF ready finish, PR process receipt, PU purchase, SL sale, SLR sales return, PUR purchase
-- return, JIS job issue, JRE job receipt) and the closing. The report reads the columns in this order.
CREATE VIEW APP_VW_STOCK_FINISH AS SELECT Z.FROM_YEAR_INT, I.CO_PATH, I.ITEM_CODE, I.ITEM_NAME,
  COALESCE(I.OP_QTY, 0) AS OP_QTY, 0.000 AS RF_QTY, M.QTY AS PR_QTY, PU.QTY AS PU_QTY, SL.QTY AS SL_QTY, SLR.QTY AS SLR_QTY,
  PUR.QTY AS PUR_QTY, JIS.QTY AS JIS_QTY, JRE.QTY AS JRE_QTY,
  COALESCE(I.OP_QTY, 0) + M.QTY + PU.QTY - SL.QTY + SLR.QTY - PUR.QTY - JIS.QTY + JRE.QTY AS CL_QTY,
  COALESCE(I.OP_PCS, 0) AS OP_PCS, 0 AS RF_PCS, M.PCS AS PR_PCS, PU.PCS AS PU_PCS, SL.PCS AS SL_PCS, SLR.PCS AS SLR_PCS,
  PUR.PCS AS PUR_PCS, JIS.PCS AS JIS_PCS, JRE.PCS AS JRE_PCS,
  COALESCE(I.OP_PCS, 0) + M.PCS + PU.PCS - SL.PCS + SLR.PCS - PUR.PCS - JIS.PCS + JRE.PCS AS CL_PCS,
  0.000 AS OP_KGS, 0.000 AS RF_KGS, M.KGS AS PR_KGS, PU.KGS AS PU_KGS, SL.KGS AS SL_KGS, 0.000 AS SLR_KGS, 0.000 AS PUR_KGS,
  0.000 AS JIS_KGS, 0.000 AS JRE_KGS, M.KGS + PU.KGS - SL.KGS AS CL_KGS
  FROM MST_IT_MAST I JOIN J_COMPANY Z ON I.CO_PATH = Z.CO_PATH
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(IT_QTY), 0) AS QTY, COALESCE(SUM(IT_PCS), 0) AS PCS, COALESCE(SUM(IT_KGS), 0) AS KGS
    FROM T_SL_ITEM WHERE CO_PATH = I.CO_PATH AND ITEM_CODE = I.ITEM_CODE) SL
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(IT_QTY), 0) AS QTY, COALESCE(SUM(IT_PCS), 0) AS PCS, COALESCE(SUM(IT_KGS), 0) AS KGS
    FROM T_PU_ITEM WHERE CO_PATH = I.CO_PATH AND ITEM_CODE = I.ITEM_CODE) PU
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(REC_QTY), 0) AS QTY, COALESCE(SUM(IT_PCS), 0) AS PCS, COALESCE(SUM(REC_KGS), 0) AS KGS
    FROM I_MILL_IT WHERE CO_PATH = I.CO_PATH AND ITEM_CODE = I.ITEM_CODE) M
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(IT_QTY), 0) AS QTY, COALESCE(SUM(IT_PCS), 0) AS PCS
    FROM T_SLR_ITEM WHERE CO_PATH = I.CO_PATH AND ITEM_CODE = I.ITEM_CODE) SLR
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(IT_QTY), 0) AS QTY, COALESCE(SUM(IT_PCS), 0) AS PCS
    FROM T_PUR_ITEM WHERE CO_PATH = I.CO_PATH AND ITEM_CODE = I.ITEM_CODE) PUR
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(ISS_QTY), 0) AS QTY, COALESCE(SUM(ISS_PCS), 0) AS PCS
    FROM I_JOB_ISSUE WHERE CO_PATH = I.CO_PATH AND ITEM_CODE = I.ITEM_CODE) JIS
  CROSS JOIN LATERAL (SELECT COALESCE(SUM(REC_QTY), 0) AS QTY, COALESCE(SUM(GP_PCS), 0) AS PCS
    FROM I_JOB_REC_IT WHERE CO_PATH = I.CO_PATH AND ITEM_CODE = I.ITEM_CODE) JRE;

-- Balance of every account: its opening balance and its ledger. Accounts of groups of type 'P' go to
-- the profit and loss (E expense when debit, I income when credit), the others to the balance sheet
-- (A asset when debit, L liability when credit).
CREATE VIEW APP_VW_AC_BALANCE AS SELECT Z.FROM_YEAR_INT, A.CO_PATH, A.AC_CODE, A.AC_NAME, G.GRAC_HEAD, G.GRAC_TYPE,
  CASE WHEN A.OP_DRCR = 'CR' THEN -1 ELSE 1 END * COALESCE(A.OP_BAL, 0) + COALESCE(T.DR, 0) - COALESCE(T.CR, 0) AS BAL_AMT
  FROM MST_AC_MAST A JOIN J_COMPANY Z ON A.CO_PATH = Z.CO_PATH JOIN MST_ACG_MAST G ON A.GRAC_CODE = G.GRAC_CODE
  LEFT JOIN (SELECT CO_PATH, AC_CODE, SUM(DR_AMOUNT) AS DR, SUM(CR_AMOUNT) AS CR FROM T_TRANDATA GROUP BY CO_PATH, AC_CODE) T
    ON A.CO_PATH = T.CO_PATH AND A.AC_CODE = T.AC_CODE;
CREATE VIEW APP_VW_FINAL_BALANCESHEET AS SELECT FROM_YEAR_INT, CO_PATH, AC_CODE, CASE WHEN BAL_AMT < 0 THEN 'L' ELSE 'A' END AS ASS_LIB,
  GRAC_HEAD, AC_NAME, BAL_AMT, CASE WHEN BAL_AMT < 0 THEN -BAL_AMT ELSE 0 END AS LIB_AMT, CASE WHEN BAL_AMT > 0 THEN BAL_AMT ELSE 0 END AS ASS_AMT
  FROM APP_VW_AC_BALANCE WHERE GRAC_TYPE <> 'P' AND BAL_AMT <> 0;
CREATE VIEW APP_VW_FINAL_PROFIT_LOSS AS SELECT FROM_YEAR_INT, CO_PATH, AC_CODE, CASE WHEN BAL_AMT < 0 THEN 'I' ELSE 'E' END AS ASS_LIB,
  GRAC_HEAD, AC_NAME, CASE WHEN BAL_AMT > 0 THEN BAL_AMT ELSE 0 END AS EXP_AMT, CASE WHEN BAL_AMT < 0 THEN -BAL_AMT ELSE 0 END AS INC_AMT
  FROM APP_VW_AC_BALANCE WHERE GRAC_TYPE = 'P' AND BAL_AMT <> 0;
-- The dashboard: the year's total of each sales, purchase and cash book.
CREATE VIEW APP_VW_DASHBOARD AS SELECT Z.FROM_YEAR_INT, A.CO_PATH, B.AC_NAME AS BOOK, A.BOOKTYPE, A.AMOUNT
  FROM (SELECT CO_PATH, TR_CODE, 'SALES' AS BOOKTYPE, SUM(NET_TOT) AS AMOUNT FROM T_SALES GROUP BY CO_PATH, TR_CODE
    UNION ALL SELECT CO_PATH, TR_CODE, 'PURCHASE', SUM(NET_TOT) FROM T_PURCHASE GROUP BY CO_PATH, TR_CODE
    UNION ALL SELECT CO_PATH, TR_CODE, 'CASH', SUM(REC_AMT) FROM T_CASH_MN GROUP BY CO_PATH, TR_CODE) A
  JOIN J_COMPANY Z ON A.CO_PATH = Z.CO_PATH JOIN MST_AC_MAST B ON A.CO_PATH = B.CO_PATH AND A.TR_CODE = B.AC_CODE;

-- Evraro keeps one company folder a financial year: the last year's folder of ANAND SYNTHETICS, with
-- its own CO_PATH and dates, A01's masters, and one sale (bill 7) with its item and ledger row, for a
-- sync of the Last year.
INSERT INTO J_COMPANY (CO_PATH, CO_CODE, CO_NAME, CO_SHORT, FROM_YEAR_INT, FROM_DATE, TO_DATE, FROM_YEAR, CO_NW_GST_NO, CO_STATE_CODE)
  SELECT 'A00', CO_CODE, CO_NAME, CO_SHORT, FROM_YEAR_INT - 1, make_date(FROM_YEAR_INT - 1, 4, 1), FROM_DATE - 1,
    (FROM_YEAR_INT - 1) || '-' || FROM_YEAR_INT, CO_NW_GST_NO, CO_STATE_CODE FROM J_COMPANY WHERE CO_PATH = 'A01';
DO $$ DECLARE t text; BEGIN
  FOREACH t IN ARRAY ARRAY['mst_ac_mast', 'mst_ac_main_mast', 'mst_station', 'mst_tr_port', 'mst_type', 'mst_it_mast', 'mst_itg_mast'] LOOP
    EXECUTE format('CREATE TEMP TABLE c AS SELECT * FROM %I WHERE CO_PATH = ''A01''; UPDATE c SET CO_PATH = ''A00''; INSERT INTO %I SELECT * FROM c; DROP TABLE c', t, t);
  END LOOP; END $$;
INSERT INTO T_SALES (CO_PATH, CO_CODE, ENT_NO, TR_CODE, BILL_NO, NCBILL_NO, BILL_DATE, AC_CODE, DL_CODE, BR_CODE, ST_CODE, TRNS_CODE, TY_CODE,
  TO_PCS, TO_QTY, SUB_TOT, TAXABLE_AMT, SGST_PER, CGST_PER, SGST_AMT, CGST_AMT, IGST_AMT, TCS_AMT, NET_TOT, T_ADD, T_LESS, LR_NO, LR_DATE, LOT_NO, REMARK_1)
  SELECT 'A00', 1, 1, 1, 7, '7', FROM_DATE + 60, 101, 0, 201, 1, 1, 0, 10, 50, 4000, 4000, 2.5, 2.5, 100, 100, 0, 0, 4200, 0, 0, 'LR0', FROM_DATE + 60, '', ''
  FROM J_COMPANY WHERE CO_PATH = 'A00';
INSERT INTO T_SL_ITEM (CO_PATH, ENT_NO, SR_NO, TR_CODE, TR_TYPE, NCBILL_NO, BILL_DATE, ITEM_CODE, IT_PCS, IT_QTY, IT_RATE, IT_AMOUNT, HSN_CODE, IT_FLD)
  SELECT 'A00', 1, 1, 1, 'SL', '7', FROM_DATE + 60, 12, 10, 50, 80, 4000, '5408', 0 FROM J_COMPANY WHERE CO_PATH = 'A00';
INSERT INTO T_TRANDATA (CO_PATH, CO_CODE, ENT_NO, ENT_DATE, TR_TYPE, SR_NO, NCBILL_NO, TR_CODE, AC_CODE, DR_AMOUNT, CR_AMOUNT, SP_TYPE, PEND, BILL_NO)
  SELECT 'A00', 1, 1, FROM_DATE + 60, 'SL', 0, '7', 1, 101, 4200, 0, '1SL', 'P', 7 FROM J_COMPANY WHERE CO_PATH = 'A00';
