-- Main database (catalog evraro): the tables and views that parts 004 and 009 read and write.
-- Plain T-SQL for SQL Server; the stand-in in stubs/SqlServer loads it into SQLite when it starts.
-- Keys that the code numbers with max()+1 are plain primary keys, not identities.
-- GO (a line of its own) ends a batch: SQL Server wants each CREATE VIEW first in its batch.

CREATE TABLE I_CUT_DETAIL (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, COLOUR_CODE int,
  FLT_CODE int, ITEM_CODE int, IT_CUT numeric(18,2), IT_PCS numeric(18,2), IT_QTY numeric(18,3),
  SIZE_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE I_CUT_MAIN (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, CUT_AC_CODE int,
  ENT_DATE datetime, FLT_CODE int, GP_CODE int, LOT_NO varchar(50), NCBILL_NO varchar(50),
  REMARK_1 varchar(250), REMARK_2 varchar(250), SRAL_NO int, SR_NO int, TO_PCS int,
  TO_QTY numeric(18,3),
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE I_DIGITAL_INWARD (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SRNO int NOT NULL, AC_CODE int, BR_CODE int,
  CHLNNO varchar(50), COLOURNAME varchar(100), DESIGNNO varchar(50), INWARDDATE datetime,
  ITCHADTI numeric(18,2), ITCUT numeric(18,2), ITEM_CODE int, ITKGS numeric(18,3),
  ITPCS numeric(18,2), ITQTY numeric(18,3), JOBAMOUNT numeric(18,2), JOBRATE numeric(18,2),
  LASTYEAR varchar(50), LOT_NO varchar(50), REMARK1 varchar(250), REMARK2 varchar(250),
  STATUS varchar(10), TR_CODE int, UNIT_CODE int, XX_ENTNO int, XX_SRNO int,
  PRIMARY KEY (CO_PATH, ENT_NO, SRNO)
);

CREATE TABLE I_EMB_INWARD (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SRNO int NOT NULL, AC_CODE int, BR_CODE int,
  CHLNNO varchar(50), COLOURNAME varchar(100), CREATED_BY varchar(50), CREATED_TIME datetime,
  CVOUNO varchar(50), DESIGNNO varchar(50), DGV_REMARK_4 varchar(250), INWARDDATE datetime,
  ITCUT numeric(18,2), ITEM_CODE int, ITPCS numeric(18,2), ITQTY numeric(18,3),
  JOBAMOUNT numeric(18,2), JOBRATE numeric(18,2), LASTYEAR varchar(50), MODIFY_BY varchar(50),
  MODIFY_TIME datetime, NCVOUNO varchar(50), REMARK1 varchar(250), REMARK2 varchar(250),
  STATUS varchar(10), TR_CODE int, UNIT_CODE int, VOUNO int, XX_ENTNO int, XX_SRNO int,
  PRIMARY KEY (CO_PATH, ENT_NO, SRNO)
);

CREATE TABLE I_INWARD_DT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, NO_SR int NOT NULL, ITEMSR_NO varchar(50),
  KGS numeric(18,2), LASTYEAR varchar(50), LOT_NO varchar(50), RECQTY numeric(18,2), TR_CODE int,
  XX_ENTNO int,
  PRIMARY KEY (CO_PATH, ENT_NO, NO_SR)
);

CREATE TABLE I_JOB_DT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, NO_SR int NOT NULL,
  DTLKGS numeric(18,2), DTLQTY numeric(18,2), REMARK_1 varchar(250), TR_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO, NO_SR)
);

CREATE TABLE I_JOB_ISSUE (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, NO_SR int NOT NULL, AC_CODE int,
  BALE_NO varchar(50), BAL_KGS numeric(18,3), BAL_PCS int, BAL_QTY numeric(18,3), BR_CODE int,
  CCHLN_NO varchar(50), CGST_A numeric(18,2), CGST_P numeric(9,2), CHLN_DATE datetime, CHLN_NO int,
  CO_CODE int, CREATED_BY varchar(50), CREATED_TIME datetime, DGV_REMARK_4 varchar(250),
  FLT_CODE int, HSN_CODE varchar(50), IGST_A numeric(18,2), IGST_P numeric(9,2),
  INWARDLINKNO varchar(50), INWARD_SRNO int, INWARD_VOUNO int, ISS_KGS numeric(18,3), ISS_PCS int,
  ISS_QTY numeric(18,3), ITEM_CODE int, IT_CUT numeric(18,2), IT_FINAL numeric(18,2),
  IT_TAXABLE numeric(18,2), JOB_CARDNO int, JOB_RATE numeric(18,2), LAST_YEAR varchar(50),
  LINK_JOBCARD_RNO int, LINK_JOBCARD_SRALNO int, LINK_JOBCARD_SRNO int, LOT_NO varchar(50),
  LR_NO varchar(50), MODIFY_BY varchar(50), MODIFY_TIME datetime, NARRATION_3 varchar(250),
  NARRATION_4 varchar(250), NCCHLN_NO varchar(50), PENDING varchar(50), PU_AMOUNT numeric(18,2),
  PU_BILLNO varchar(50), PU_CODE int, PU_ENTNO int, PU_NOSR int, PU_RATE numeric(18,2),
  PU_SRAL_NO int, REC_KGS numeric(18,3), REC_PCS int, REC_QTY numeric(18,3), REF_NO varchar(50),
  REMARK_1 varchar(250), REMARK_2 varchar(250), REMARK_3 varchar(250), REMARK_B varchar(250),
  RE_FINISH varchar(50), SGST_A numeric(18,2), SGST_P numeric(9,2), TOT_GST_A numeric(18,2),
  TOT_GST_P numeric(9,2), TRNS_CODE int, TR_CODE int, UNIT_CODE int, XX_ENTNO int,
  PRIMARY KEY (CO_PATH, ENT_NO, NO_SR)
);

CREATE TABLE I_JOB_IT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, CONS_PCS numeric(18,2),
  CONS_QTY numeric(18,3), CO_CODE int, CP varchar(10), CUT_PEND varchar(50), FLT_CODE int,
  GP_CODE int, GP_CUT numeric(18,2), GP_PCS numeric(18,2), GP_TP int, ITEM_CODE int,
  IT_AMOUNT numeric(18,2), IT_PCS numeric(18,2), IT_RATE numeric(18,2), LOTNO varchar(50),
  PLAIN_PCS numeric(18,2), PLAIN_QTY numeric(18,3), RATE_PER numeric(9,2), REC_QTY numeric(18,3),
  SGC varchar(50), SHORT_PCS numeric(18,2), SHORT_QTY numeric(18,3), SH_TG numeric(18,2),
  SND_ENTNO int, SND_QTY numeric(18,3), SND_QTY_TP numeric(18,3), SRAL_NO int, TR_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE I_JOB_REC (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, ADD_CB numeric(18,2),
  AMT_1 numeric(18,2), AMT_2 numeric(18,2), BILL_DATE datetime, BR_CODE int, CO_CODE int,
  EDU_AMT numeric(18,2), EDU_PER numeric(9,2), FLT_CODE int, NCBILL_NO varchar(50),
  NET_TOT numeric(18,2), PER_1 numeric(9,2), PER_2 numeric(9,2), REMARK_1 varchar(250),
  REMARK_2 varchar(250), ROUND_OFF numeric(18,2), SGC varchar(50), SRAL_NO int,
  SUB_TOT numeric(18,2), TDS_AMT numeric(18,2), TDS_PER numeric(9,2), TO_PCS int,
  TO_REC_QTY numeric(18,3), TO_SND_QTY numeric(18,3), TR_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE I_JOB_RECEIPT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, OPEN_CLOSE varchar(10),
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE I_MILL_CH (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, BAL_KGS numeric(18,3),
  BAL_PCS int, BAL_QTY numeric(18,3), BR_CODE int, CCHLN_NO varchar(50), CHLN_DATE datetime,
  CHLN_NO int, CO_CODE int, CREATED_BY varchar(50), CREATED_TIME datetime, FINISH_CODE int,
  FLT_CODE int, F_SINGLE_MULTI varchar(50), ISS_KGS numeric(18,3), ISS_PCS int,
  ISS_QTY numeric(18,3), ITEM_CODE int, JOB_NUM int, JOB_RATE numeric(18,2), LAST_YEAR varchar(50),
  LINK_MIT_UNQ_ID varchar(50), LOT_NO varchar(50), LR_NO varchar(50), MARKA_NO varchar(50),
  MASTER_NAME varchar(100), MODIFY_BY varchar(50), MODIFY_TIME datetime, NCCHLN_NO varchar(50),
  PENDING varchar(50), PU_AMOUNT numeric(18,2), PU_BILLNO varchar(50), PU_CODE int, PU_ENTNO int,
  PU_RATE numeric(18,2), REC_KGS numeric(18,3), REC_PCS int, REC_QTY numeric(18,3),
  REMARK_1 varchar(250), REMARK_2 varchar(250), RE_FINISH varchar(50), RF_SRAL_NO int,
  RF_SR_NO int, TRANSPORT varchar(50), TR_CODE int, XX_ENTNO int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE I_MILL_CH_DTL (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, NO_SR int NOT NULL, CO_CODE int,
  DTL_PU_RATE numeric(18,2), ISS_DTL_KGS numeric(18,3), ISS_DTL_PCS numeric(18,2),
  ISS_DTL_QTY numeric(18,3), XX_ENTNO int,
  PRIMARY KEY (CO_PATH, ENT_NO, NO_SR)
);

CREATE TABLE I_MILL_DT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, CO_CODE int,
  CP varchar(10), IT_KGS numeric(18,3), IT_PCS int, IT_QTY numeric(18,3), IT_QTY_TP numeric(18,3),
  IT_REMARK varchar(250), JOBNO int, PU_ENTNO int, PU_IT_SRNO int, PU_NO_SR int, PU_SRNO int,
  REC_ENTNO int, REC_KGS numeric(18,3), REC_NCBILLNO varchar(50), REC_NOSR int,
  REC_QTY numeric(18,3), REC_SRALNO int, SHORT_QTY numeric(18,3), XX_ENT_NO int, XX_SR_NO int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE I_MILL_GP (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, OPEN_CLOSE varchar(10),
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE I_MILL_IT (
  CO_PATH varchar(100) NOT NULL, SND_ENTNO int NOT NULL, ITEM_CODE int,
  PRIMARY KEY (CO_PATH, SND_ENTNO)
);

CREATE TABLE I_OUTWARD_DT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, NO_SR int NOT NULL, ITEMSR_NO varchar(50),
  LOT_NO varchar(50), SEND_FQTY numeric(18,2), SEND_GKGS numeric(18,2), SEND_GQTY numeric(18,2),
  SEND_TPQTY numeric(18,2), SHORT_PER numeric(18,2), SHORT_QTY numeric(18,3),
  PRIMARY KEY (CO_PATH, ENT_NO, NO_SR)
);

CREATE TABLE I_SLCH_DT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, NO_SR int NOT NULL,
  CTN_NO varchar(50), DESIGN_NO varchar(50), GRS_WGT numeric(18,3), ITEM_CODE int,
  IT_CUT numeric(18,2), IT_DT_NETQTY numeric(18,3), IT_DT_PCS numeric(18,2), NET_WGT numeric(18,3),
  QTY numeric(18,3), QUALITY varchar(50), REMARK_1 varchar(250), TR_CODE int, YARD numeric(18,2),
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO, NO_SR)
);

CREATE TABLE I_SL_CHALLAN (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, AL_HEAD1 varchar(100),
  AL_HEAD2 varchar(100), AMT_1 numeric(18,2), AMT_2 numeric(18,2), AMT_3 numeric(18,2),
  AMT_4 numeric(18,2), AMT_5 numeric(18,2), AMT_6 numeric(18,2), BILL_DATE datetime, BR_CODE int,
  CCHLN_NO varchar(50), CHLN_DATE datetime, CHLN_NO int, DL_CODE int, DUE_DATE datetime,
  DUE_DAYS int, FREIGHT numeric(18,2), HASTE varchar(10), LOT_NO varchar(50), LR_DATE datetime,
  LR_NO varchar(50), NCBILL_NO varchar(50), NCCHLN_NO varchar(50), NET_TOT numeric(18,2),
  ORD_DATE datetime, ORD_NO varchar(50), PER_1 numeric(9,2), PER_2 numeric(9,2),
  PER_3 numeric(9,2), PER_4 numeric(9,2), PER_5 numeric(9,2), PER_6 numeric(9,2), PM_1 varchar(50),
  PM_2 varchar(50), PM_3 varchar(50), PM_4 varchar(50), PM_5 varchar(50), PM_6 varchar(50),
  REMARK_1 varchar(250), REMARK_2 varchar(250), ROUND_OFF numeric(18,2), SEND_ENTNO int,
  SGC varchar(50), SRAL_NO int, STATUS varchar(10), ST_CODE int, SUB_TOT numeric(18,2),
  TO_KGS numeric(18,3), TO_PCS int, TO_QTY numeric(18,3), TO_QTY1 numeric(18,3), TRNS_CODE int,
  TR_CODE int, TY_CODE int, T_ADD numeric(18,2), T_LESS numeric(18,2), WEIGHT numeric(18,3),
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE I_SL_CH_IT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, AUTO_NO int,
  BILL_DATE datetime, DISC_AMT1 numeric(18,2), DISC_AMT2 numeric(18,2), DISC_AMT3 numeric(18,2),
  DISC_PER1 numeric(9,2), DISC_PER2 numeric(9,2), DISC_PER3 numeric(9,2), ITEM_CODE int,
  IT_AMOUNT numeric(18,2), IT_CUT numeric(18,2), IT_DISC1 varchar(50), IT_DISC2 varchar(50),
  IT_DISC3 varchar(50), IT_DISC4 varchar(50), IT_DISC5 varchar(50), IT_DISC6 varchar(50),
  IT_FLD numeric(18,2), IT_KGS numeric(18,3), IT_MRP numeric(18,2), IT_PCS numeric(18,2),
  IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_RATE numeric(18,2), NCCHLN_NO varchar(50),
  SGC varchar(50), STOCK_CP varchar(50), TR_CODE int, TR_TYPE varchar(50), UNIT_CODE int,
  VAT_AMT1 numeric(18,2), VAT_AMT2 numeric(18,2), VAT_PER1 numeric(9,2), VAT_PER2 numeric(9,2),
  XX_ENTNO int, XX_ENT_SRNO int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE J_COMPANY (
  CO_CODE int NOT NULL, CO_ADD_1 varchar(250), CO_ADD_2 varchar(250), CO_ADHAR_NO varchar(50),
  CO_APPL_TCS varchar(50), CO_APPL_TDS varchar(50), CO_BANK_DETAIL varchar(50),
  CO_CITY varchar(50), CO_CST_NO varchar(50), CO_DESIGNATION varchar(50), CO_EMAIL varchar(100),
  CO_EMAIL_PASS varchar(100), CO_E_USER_ID varchar(50), CO_E_USER_PASS varchar(50),
  CO_FAX_1 varchar(50), CO_F_ADD1 varchar(250), CO_F_ADD2 varchar(250), CO_F_CITY varchar(50),
  CO_GST_NO varchar(50), CO_MOBILE_1 varchar(50), CO_NAME varchar(100), CO_NAME_1 varchar(100),
  CO_NEXTYEAR_DB varchar(50), CO_NW_GST_NO varchar(50), CO_PAN_NO varchar(50),
  CO_PATH varchar(100), CO_PHONE_1 varchar(50), CO_PHONE_2 varchar(50), CO_PHONE_3 varchar(50),
  CO_PINCODE varchar(50), CO_PREVYEAR_DB varchar(50), CO_SHORT varchar(50),
  CO_SIGNATURE varchar(50), CO_SLTAX_NO varchar(50), CO_STATE_CODE int, CO_TAN_NO varchar(50),
  CO_TYPE varchar(50), CO_WEBSITE varchar(50), CO_WORK varchar(50), CO_YR_CLOSE_YN int,
  DSP_ON_SCREEN_YN bit, FROM_DATE datetime, FROM_YEAR int, FROM_YEAR_INT int, LAST_YR_CO_CODE int,
  MAIN_MST_YN bit, NEXT_YR_CO_CODE int, TO_DATE datetime, VIEW_LOG bit, VW_SELECT bit,
  PRIMARY KEY (CO_CODE)
);

CREATE TABLE J_LOGIN_DT (
  USER_CODE int NOT NULL, MN_ADD int, MN_DEL int, MN_EDIT int, MN_FIND int,
  PRIMARY KEY (USER_CODE)
);

CREATE TABLE L_BEAM_ENTRY (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, BAL_MTRS numeric(18,3), BEAM_NO varchar(50),
  BEAM_POSITION varchar(50), BEAM_QTY numeric(18,3), B_WEIGHT numeric(18,3), COMP_DATE datetime,
  DENIER int, ENDS int, INSTALL_DATE datetime, ITEM_CODE int, IT_PCS int, IT_QTY numeric(18,3),
  LENTH int, MACHINE_NO varchar(50), MAKER_CODE int, MAKER_RATE numeric(18,2),
  OIL_WEIGHT numeric(18,3), PICK_INCH int, PRODUCE_MTRS numeric(18,3), PRODUCE_WT numeric(18,3),
  REED int, REMARK varchar(250), SHTG_PER numeric(9,2), SPREADER_CODE int, SPREADER_DATE datetime,
  SPREADER_RATE numeric(18,2), TR_CODE int, WARP_DATE datetime, WEFT_DENIER int,
  WEFT_QTY numeric(18,3), WEFT_WGT numeric(18,3), WGT_QTY_100 numeric(18,3),
  WGT_TAKA numeric(18,3), WIDTH_INCH int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE L_PRODUCTION (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, BEAM_NO int, DESIGN varchar(50),
  FOLD_DATE datetime, FOLD_MTR numeric(18,3), MACHINE_NO varchar(50), REMARK_1 varchar(250),
  SERIAL_NO int, TAKA_NO int, TR_CODE int, WEIGHT numeric(18,3),
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE L_PRODUCTION_DETAIL (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, IT_AMT numeric(18,2),
  IT_QTY numeric(18,3), IT_RATE numeric(18,2), WORKER_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE MST_ACG_MAST (
  GRAC_CODE int NOT NULL, CH_STATUS int, DB_ADT bit, DB_BRK bit, DB_CST bit, DB_DR_CR varchar(50),
  DB_DUE bit, DB_EDU bit, DB_GST bit, DB_INT bit, DB_MAX bit, DB_MG bit, DB_MIN bit, DB_PAN bit,
  DB_SUR bit, DB_TDS bit, DB_TRNS bit, GRAC_HEAD varchar(100), GRAC_TYPE varchar(50),
  GRCHR_CODE varchar(50), PRIMARY_CD int, PRIMARY_YN varchar(50), VIEW_LOG int,
  PRIMARY KEY (GRAC_CODE)
);

CREATE TABLE MST_AC_MAIN_MAST (
  CO_PATH varchar(100) NOT NULL, AC_CODE int NOT NULL, AC_AC_CODE int, AC_NAME varchar(100),
  ADD_1 varchar(250), ADD_2 varchar(250), BR_CODE int, CO_CODE int, DIST varchar(50),
  GRAC_CODE int, MOBILE varchar(50), PHONE_O varchar(50), PHONE_R varchar(50), STATE varchar(50),
  ST_CODE int, TRNS_CODE int,
  PRIMARY KEY (CO_PATH, AC_CODE)
);

CREATE TABLE MST_AC_MAST (
  CO_PATH varchar(100) NOT NULL, AC_CODE int NOT NULL, ABWML_TYPE varchar(50),
  AC_ALIAS varchar(50), AC_BANK_1 varchar(50), AC_BANK_2 varchar(50), AC_ID varchar(50),
  AC_NAME varchar(100), AC_NO_1 varchar(50), AC_NO_2 varchar(50), AC_STATUS varchar(50),
  AC_STATUS_NOTE varchar(250), ADD_1 varchar(250), ADD_2 varchar(250), ADD_3 varchar(250),
  ADD_PER numeric(9,2), ADHAR_NO varchar(50), AGCY_OP_BAL numeric(18,2), AGCY_OP_DRCR varchar(10),
  AREA_CODE int, BOOK_CD int, BOOK_YN int, BRK_COMMI numeric(18,2), BR_CODE int,
  CAPITAL numeric(18,2), CH_STATUS int, CL_BAL numeric(18,2), CL_DRCR varchar(10),
  CONTACT_PERSON varchar(50), CO_CODE int, CREATE_DATE datetime, CR_AMT numeric(18,2),
  CST_NO varchar(50), DHARA_PER numeric(9,2), DIST varchar(50), DR_AMT numeric(18,2),
  DTL_SMRY varchar(50), DUE_DAYS int, EDU_PER numeric(9,2), EMAIL varchar(100),
  EWAY_PASS varchar(50), E_COMM int, FADD_1 varchar(250), FADD_2 varchar(250), FDIST varchar(50),
  FMOBILE varchar(50), FPHONE varchar(50), FSTATE varchar(50), FST_NAME varchar(100),
  GRAC_CODE int, GST_NO varchar(50), HEAD1 varchar(100), HEAD2 varchar(100), HEAD3 varchar(100),
  HSN_CODE varchar(50), IDX_CD int, INCLUD_TAX varchar(50), INT_PER numeric(9,2),
  MAX_LVL numeric(18,2), MIN_LVL numeric(18,2), MN_CODE int, MN_UND varchar(50),
  MOBILE varchar(50), MSME_NO varchar(50), MSME_TYPE varchar(50), NW_GST_NO varchar(50),
  OP_BAL numeric(18,2), OP_DRCR varchar(10), PAGE_NO int, PAN_NO varchar(50), PHONE_O varchar(50),
  PHONE_R varchar(50), REMARK_1 varchar(250), ROW_FINISH varchar(50), SALESMN_CODE int,
  STATE varchar(50), STATE_CODE int, ST_CODE int, SUR_PER numeric(9,2), TAX_RETAIL varchar(50),
  TCS_PER numeric(9,2), TDS_PER numeric(9,2), TIK_UN int, TRNS_CODE int, TT_SALE numeric(18,2),
  TY_CODE int, VIEW_LOG int, WEBSITE varchar(50),
  PRIMARY KEY (CO_PATH, AC_CODE)
);

CREATE TABLE MST_AREA (
  CO_PATH varchar(100) NOT NULL, AREA_CODE int NOT NULL, AREA_NAME varchar(100), CO_CODE int,
  NOTE1 varchar(250), NOTE2 varchar(250),
  PRIMARY KEY (CO_PATH, AREA_CODE)
);

CREATE TABLE MST_BOOK_MN (
  BOOK_CODE int NOT NULL, BOOK_NAME varchar(100), VIEW_LOG int,
  PRIMARY KEY (BOOK_CODE)
);

CREATE TABLE MST_CHQ_OPENING (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, ACC_BILL varchar(10), AC_CODE int,
  CHQ_CODE int, CHQ_DATE datetime, CHQ_NO varchar(50), CHQ_RETURN bit, CHQ_STK varchar(50),
  CSRAL_NO varchar(50), INT_BRANCH_NO varchar(50), NCSRAL_NO varchar(50), PEND varchar(10),
  REC_AMT numeric(18,2), REC_DATE datetime, REC_PAY varchar(10), REMARK_1 varchar(250),
  REMARK_2 varchar(250), RT_DATE datetime, SLIP_NO varchar(50), SRAL_NO int, TR_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE MST_COLOUR (
  CO_PATH varchar(100) NOT NULL, COLOUR_CODE int NOT NULL, COLOUR_NAME varchar(100), CO_CODE int,
  NOTE1 varchar(250), NOTE2 varchar(250),
  PRIMARY KEY (CO_PATH, COLOUR_CODE)
);

CREATE TABLE MST_DRAW_BANK (
  CO_PATH varchar(100) NOT NULL, MST_CODE int NOT NULL, CO_CODE int, MST_NAME varchar(100),
  VIEW_LOG int,
  PRIMARY KEY (CO_PATH, MST_CODE)
);

CREATE TABLE MST_DRIVER (
  CO_PATH varchar(100) NOT NULL, MST_CODE int NOT NULL, CO_CODE int, DRIVER_LICENCENO varchar(50),
  DRIVER_NM varchar(50),
  PRIMARY KEY (CO_PATH, MST_CODE)
);

CREATE TABLE MST_GODWON (
  CO_PATH varchar(100) NOT NULL, MST_CODE int NOT NULL, ADDRESS_1 varchar(250),
  ADDRESS_2 varchar(250), B_SORT_NM varchar(50), MST_NAME varchar(100), PUMP_STATUS numeric(18,2),
  VIEW_LOG int,
  PRIMARY KEY (CO_PATH, MST_CODE)
);

CREATE TABLE MST_ITG_MAST (
  CO_PATH varchar(100) NOT NULL, GRIT_CODE int NOT NULL, CO_CODE int, GRIT_NAME varchar(100),
  VIEW_LOG int,
  PRIMARY KEY (CO_PATH, GRIT_CODE)
);

CREATE TABLE MST_IT_MAST (
  CO_PATH varchar(100) NOT NULL, ITEM_CODE int NOT NULL, CHR_CODE varchar(50), CL_PCS int,
  CL_QTY numeric(18,3), CL_VAL numeric(18,2), CO_CODE int, CUT numeric(18,2),
  EWAY_PROD_DESC varchar(50), EWAY_PROD_NAME varchar(100), FOLD int, GRIT_CODE int,
  GST_2ND_PER varchar(50), GST_PER varchar(50), G_CL_PCS int, G_CL_QTY numeric(18,3),
  G_CL_VAL numeric(18,2), G_OP_KGS numeric(18,3), G_OP_PCS int, G_OP_QTY numeric(18,3),
  G_OP_RATE numeric(18,2), G_OP_VAL numeric(18,2), HSN_CODE varchar(50), ITEM_NAME varchar(100),
  IT_BUNDLE int, IT_CD int, IT_REMARK_1 varchar(250), IT_REMARK_2 varchar(250),
  IT_REMARK_3 varchar(250), IT_TOT_VALUE numeric(18,2), IT_VALUE_1 numeric(18,2),
  IT_VALUE_2 numeric(18,2), IT_VALUE_3 numeric(18,2), JOB_RATE numeric(18,2), J_CL_PCS int,
  J_CL_QTY numeric(18,3), J_CL_VAL numeric(18,2), J_OP_PCS int, J_OP_QTY numeric(18,3),
  J_OP_RATE numeric(18,2), J_OP_VAL numeric(18,2), MAX_LEVEL numeric(18,2),
  MIN_LEVEL numeric(18,2), MRP numeric(18,2), M_CL_PCS int, M_CL_QTY numeric(18,3),
  M_CL_VAL numeric(18,2), M_OP_KGS numeric(18,3), M_OP_PCS int, M_OP_QTY numeric(18,3),
  M_OP_RATE numeric(18,2), M_OP_VAL numeric(18,2), NEGATIVE bit, OP_KGS numeric(18,3), OP_PCS int,
  OP_QTY numeric(18,3), OP_RATE numeric(18,2), OP_VAL numeric(18,2), PU_RATE numeric(18,2),
  RATE_PER1 numeric(9,2), RATE_PER2 numeric(9,2), RATE_PER3 numeric(9,2),
  RATE_PROFIT numeric(18,2), SHOW_ALLFORM varchar(50), SL_RATE numeric(18,2),
  TAX_RATE numeric(18,2), TAX_RATE1 numeric(18,2), UNIT_CODE int, VIEW_LOG int,
  PRIMARY KEY (CO_PATH, ITEM_CODE)
);

CREATE TABLE MST_IT_RATE_MAST (
  CO_PATH varchar(100) NOT NULL, AC_CODE int NOT NULL, ST_CODE int NOT NULL,
  MN_ITEM_CODE int NOT NULL, SR_NO int NOT NULL, ITEM_CODE int, IT_PCS numeric(18,2),
  IT_QTY numeric(18,3), IT_UNIT int, RATE numeric(18,2),
  PRIMARY KEY (CO_PATH, AC_CODE, ST_CODE, MN_ITEM_CODE, SR_NO)
);

CREATE TABLE MST_IT_TAX_SLAB (
  CO_PATH varchar(100) NOT NULL, SLAB_CODE int NOT NULL, CESS numeric(18,2), CGST numeric(18,2),
  CO_CODE int, IGST numeric(18,2), IT_CAT varchar(50), SGST numeric(18,2), SLAB_NAME varchar(100),
  PRIMARY KEY (CO_PATH, SLAB_CODE)
);

CREATE TABLE MST_MN_GRP (
  CO_PATH varchar(100) NOT NULL, MAIN_CODE int NOT NULL, CO_CODE int, MAIN_NAME varchar(100),
  VIEW_LOG int,
  PRIMARY KEY (CO_PATH, MAIN_CODE)
);

CREATE TABLE MST_ONLN_KEY (
  CO_PATH varchar(100) NOT NULL, MST_CODE int NOT NULL, ADD_1 varchar(250), ADD_2 varchar(250),
  BOOK_TYPE varchar(50), CO_CODE int, FUNCTION_KEY varchar(50), MST_NAME varchar(100), ST_CODE int,
  TRNS_CODE int, VIEW_LOG int,
  PRIMARY KEY (CO_PATH, MST_CODE)
);

CREATE TABLE MST_RATE_DATEWISE (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, DATE datetime,
  ITEM_CODE int, IT_RATE numeric(18,2),
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE MST_SIZE (
  CO_PATH varchar(100) NOT NULL, SIZE_CODE int NOT NULL, CO_CODE int, NOTE1 varchar(250),
  NOTE2 varchar(250), SIZE_NAME varchar(100),
  PRIMARY KEY (CO_PATH, SIZE_CODE)
);

CREATE TABLE MST_STATION (
  CO_PATH varchar(100) NOT NULL, ST_CODE int NOT NULL, CO_CODE int, DIST varchar(50),
  DISTANCE varchar(50), PIN_CODE varchar(50), STATE varchar(50), STATE_CODE int,
  ST_NAME varchar(100), VIEW_LOG int,
  PRIMARY KEY (CO_PATH, ST_CODE)
);

CREATE TABLE MST_TR_PORT (
  CO_PATH varchar(100) NOT NULL, TRNS_CODE int NOT NULL, AC_CODE int, ADD_1 varchar(250),
  ADD_2 varchar(250), CITY varchar(50), CO_CODE int, PHONE_1 varchar(50), TRNS_EMAIL varchar(100),
  TRNS_GSTIN varchar(50), TRNS_MODE varchar(50), TRNS_NAME varchar(100), TRNS_PINCODE varchar(50),
  TRNS_STATE varchar(50), VIEW_LOG int,
  PRIMARY KEY (CO_PATH, TRNS_CODE)
);

CREATE TABLE MST_TYPE (
  CO_PATH varchar(100) NOT NULL, MST_CODE int NOT NULL, CO_CODE int, MST_NAME varchar(100),
  REG_GST varchar(50), TAX_GST varchar(50), VIEW_LOG int,
  PRIMARY KEY (CO_PATH, MST_CODE)
);

CREATE TABLE MST_UNIT (
  CO_PATH varchar(100) NOT NULL, UNIT_CODE int NOT NULL, CO_CODE int, QUC varchar(50),
  UNIT_NAME varchar(100), VIEW_LOG int,
  PRIMARY KEY (CO_PATH, UNIT_CODE)
);

CREATE TABLE MST_VEHICLE (
  CO_PATH varchar(100) NOT NULL, MST_CODE int NOT NULL, CHESIS_NO varchar(50),
  ENGINE_NO varchar(50), INSURANCE varchar(50), POLICY varchar(50), VEHICLE_NO varchar(50),
  VEHICLE_TYPE varchar(50),
  PRIMARY KEY (CO_PATH, MST_CODE)
);

-- An edit logs its OLD and NEW rows under one UNQ_ENTNO, so ENTRY_TYPE is part of each log's key.
CREATE TABLE R_LOGCASH (
  CO_PATH varchar(100) NOT NULL, UNQ_ENTNO int NOT NULL, ACC_BILL varchar(10), AC_CODE int,
  AMOUNT numeric(18,2), BOOK varchar(50), CHQ_CODE int, CHQ_NO varchar(50),
  ENTRY_TYPE varchar(50) NOT NULL, ENT_NO int, MDATE datetime, MUSER varchar(50),
  NCSRAL_NO varchar(50), PAY_TYPE varchar(50),
  REMARK_1 varchar(250), REMARK_2 varchar(250), TR_CODE int, VOU_DATE datetime,
  PRIMARY KEY (CO_PATH, UNQ_ENTNO, ENTRY_TYPE)
);

CREATE TABLE R_LOGDETAIL (
  CO_PATH varchar(100) NOT NULL, UNQ_ENTNO int NOT NULL, SR_NO int NOT NULL,
  ADD_AMT1 numeric(18,2), BOOK varchar(50), DIS_AMT1 numeric(18,2), DIS_AMT2 numeric(18,2),
  ENTRY_TYPE varchar(50) NOT NULL, ENT_NO int, FOLD_AMT numeric(18,2), ITEM_CODE int,
  IT_AMOUNT numeric(18,2), IT_CUT numeric(18,2), IT_FLD numeric(18,2), IT_KGS numeric(18,3),
  IT_PCS numeric(18,2), IT_QTY numeric(18,3), IT_RATE numeric(18,2), MDATE datetime,
  MUSER varchar(50), NCBILL_NO varchar(50), RD_AMT1 numeric(18,2), TOT_GST_A numeric(18,2),
  TOT_GST_P numeric(9,2), UNIT_CODE int,
  PRIMARY KEY (CO_PATH, UNQ_ENTNO, ENTRY_TYPE, SR_NO)
);

CREATE TABLE R_LOGISSUE (
  CO_PATH varchar(100) NOT NULL, UNQ_ENTNO int NOT NULL, AC_CODE int, BOOK varchar(50),
  CHLN_DATE datetime, ENTRY_TYPE varchar(50) NOT NULL, ENT_NO int, ITEM_CODE int,
  IT_KGS numeric(18,3),
  IT_PCS numeric(18,2), IT_QTY numeric(18,3), JOB_RATE numeric(18,2), MDATE datetime,
  MUSER varchar(50), NCCHLN_NO varchar(50), PU_BILLNO varchar(50), PU_CODE int,
  PU_RATE numeric(18,2), TR_CODE int,
  PRIMARY KEY (CO_PATH, UNQ_ENTNO, ENTRY_TYPE)
);

CREATE TABLE R_LOGMAIN (
  CO_PATH varchar(100) NOT NULL, UNQ_ENTNO int NOT NULL, AC_CODE int, BILL_DATE datetime,
  BOOK varchar(50), BR_CODE int, CGST_AMT numeric(18,2), DL_CODE int,
  ENTRY_TYPE varchar(50) NOT NULL,
  ENT_NO int, HASTE varchar(10), IGST_AMT numeric(18,2), LR_NO varchar(50), MDATE datetime,
  MUSER varchar(50), NCBILL_NO varchar(50), NCCHLN_NO varchar(50), NET_TOT numeric(18,2),
  SGST_AMT numeric(18,2), SRAL_NO int, ST_CODE int, TAXABLE_AMT numeric(18,2),
  TCS_AMT numeric(18,2), TOT_GST_PER numeric(9,2), TO_KGS numeric(18,3), TO_PCS int,
  TO_QTY numeric(18,3), TRNS_CODE int, TR_CODE int, TY_CODE int, T_ADD numeric(18,2),
  T_LESS numeric(18,2), T_TDS_AMT numeric(18,2),
  PRIMARY KEY (CO_PATH, UNQ_ENTNO, ENTRY_TYPE)
);

CREATE TABLE TT_CALL_BOOK (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, ATTEND_BY_CD int,
  ATTEND_NXT_CD int, C_V varchar(50), ENT_DATE datetime, NEW_REGULAR varchar(50),
  NEXT_DATE datetime, REMARK varchar(250), SRAL_NO int, STATUS varchar(10), TR_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_AGENCY (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, AL_HEAD1 varchar(100),
  AL_HEAD2 varchar(100), AMT_1 numeric(18,2), AMT_2 numeric(18,2), BILL_DATE datetime, BOOK_NO int,
  BR_CODE int, CHLN_DATE datetime, COMMI_AMT numeric(18,2), COMMI_PER numeric(9,2),
  CREATED_BY varchar(50), CREATED_TIME datetime, DL_CODE int, DUE_DATE datetime, DUE_DAYS int,
  FREIGHT numeric(18,2), GST_AMT numeric(18,2), GST_PER numeric(9,2), HASTE varchar(10),
  LOT_NO varchar(50), LR_DATE datetime, LR_NO varchar(50), MODIFY_BY varchar(50),
  MODIFY_TIME datetime, NCBILL_NO varchar(50), NCCHLN_NO varchar(50), NET_TOT numeric(18,2),
  OPEN_CLOSE varchar(10), ORD_DATE datetime, ORD_NO varchar(50), OTH_AMT numeric(18,2),
  OTH_PER numeric(9,2), PER_1 numeric(9,2), PER_2 numeric(9,2), PM_1 varchar(50), PM_2 varchar(50),
  RD_AMT numeric(18,2), RD_RATE numeric(18,2), REMARK_1 varchar(250), REMARK_2 varchar(250),
  ROUND_OFF numeric(18,2), SRAL_NO int, STATUS varchar(10), STATUS_SUPPLIER varchar(50),
  ST_CODE int, SUB_TOT numeric(18,2), TAXABLE_AMT numeric(18,2), TCS_AMT numeric(18,2),
  TCS_PER numeric(9,2), TO_KGS numeric(18,3), TO_PCS int, TO_QTY numeric(18,3),
  TO_QTY1 numeric(18,3), TRNS_CODE int, TR_CODE int, T_ADD numeric(18,2), T_LESS numeric(18,2),
  WEIGHT numeric(18,3),
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_AGENCY_CASH_MN (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, ACC_BILL varchar(10), AC_CODE int,
  BRK_AC_CODE int, CHQ_CODE int, CHQ_DATE datetime, CHQ_NO varchar(50), CHQ_RETURN bit,
  CHQ_STK varchar(50), COMMI_AMT numeric(18,2), COMMI_DATE datetime, COMMI_PAID varchar(50),
  COMMI_PAID_DTL varchar(50), COMMI_PER numeric(9,2), CPAID_NCVOU_NO varchar(50),
  CREATED_BY varchar(50), CREATED_TIME datetime, CSRAL_NO varchar(50), GST_AMT numeric(18,2),
  INT_BRANCH_NO varchar(50), LOCK_ENTRY varchar(10), MODIFY_BY varchar(50), MODIFY_TIME datetime,
  NCSRAL_NO varchar(50), NEWCBFORM varchar(50), ONACCOUNT varchar(50), ONACC_AMT numeric(18,2),
  ONACC_SRNO int, ONCOMMI_AMT numeric(18,2), OPEN_CLOSE varchar(10), PEND varchar(10),
  REC_AMT numeric(18,2), REC_DATE datetime, REC_PAY varchar(10), REC_UNPAID numeric(18,2),
  REMARK_1 varchar(250), REMARK_2 varchar(250), RT_DATE datetime, SLIP_NO varchar(50), SRAL_NO int,
  SUP_CODE int, TDS_AMT numeric(18,2), TO_ADJUSTED_ENTNO int, TR_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_AGENCY_CASH_RPD (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, NO_SR int NOT NULL,
  AC_ADLS_CODE6 numeric(18,2), AC_ADLS_CODE7 numeric(18,2), ADJUST numeric(18,2), AGCY_SRNO int,
  AMT_1 numeric(18,2), AMT_2 numeric(18,2), AMT_3 numeric(18,2), AMT_4 numeric(18,2),
  AMT_5 numeric(18,2), AMT_6 numeric(18,2), AMT_7 numeric(18,2), AMT_BC numeric(18,2),
  BILL_AMT numeric(18,2), BILL_DATE datetime, CLOSEBILL varchar(50), FROM_ADJUSTED_ENTNO int,
  FROM_ADJUSTED_SPTYPE varchar(50), INVOICE varchar(50), NEW varchar(10), OUT_AMT numeric(18,2),
  PART_RECRG numeric(18,2), PER_1 numeric(9,2), PER_2 numeric(9,2), PER_3 numeric(9,2),
  PER_4 numeric(9,2), PER_5 numeric(9,2), PER_6 numeric(9,2), PER_7 numeric(9,2),
  PER_BC numeric(9,2), PM_1 varchar(50), PM_2 varchar(50), PM_3 varchar(50), PM_4 varchar(50),
  PM_5 varchar(50), PM_6 varchar(50), PM_7 varchar(50), RC_REM varchar(50), RD_PEND varchar(50),
  RD_PQ varchar(50), RD_TO_PCS numeric(18,2), RD_TO_QTY numeric(18,3), REC_AMT numeric(18,2),
  RG_PEND varchar(50), SELEC varchar(50), SP_TYPE varchar(50), STATUS varchar(10),
  TAXABLE_AMT numeric(18,2), TDS_AMT numeric(18,2), TOT_DISC numeric(18,2), XX_ENT int,
  PRIMARY KEY (CO_PATH, ENT_NO, NO_SR)
);

CREATE TABLE T_AGENCY_CHQDETAIL (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, CHQ_AMT numeric(18,2),
  CHQ_BANK varchar(50), CHQ_CODE int, CHQ_DATE datetime, CHQ_NO varchar(50),
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE T_AGENCY_COMMI_MN (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, ACC_BILL varchar(10), AC_CODE int,
  ADLS_AMT numeric(18,2), CHQ_CODE int, CHQ_DATE datetime, CHQ_NO varchar(50),
  COMMI_AMT numeric(18,2), CVOU_NO varchar(50), NCVOU_NO varchar(50), OPEN_CLOSE varchar(10),
  REC_AMT numeric(18,2), REC_DATE datetime, REC_PAY varchar(10), REMARK_1 varchar(250),
  REMARK_2 varchar(250), TDS_AMT numeric(18,2), TR_CODE int, VOU_NO int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_AGENCY_COMMI_RPD (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, NO_SR int NOT NULL, ADJUST numeric(18,2),
  COMMI_AMT numeric(18,2), COMMI_DATE datetime, NCVOU_NO varchar(50), NEW varchar(10),
  SP_TYPE varchar(50), STATUS varchar(10), XX_ENT int,
  PRIMARY KEY (CO_PATH, ENT_NO, NO_SR)
);

CREATE TABLE T_AGENCY_ITEM (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, ADD_AMT1 numeric(18,2),
  ADD_PER1 numeric(9,2), BILL_DATE datetime, DIS_AMT1 numeric(18,2), DIS_AMT2 numeric(18,2),
  DIS_PER1 numeric(9,2), DIS_PER2 numeric(9,2), FOLD_AMT numeric(18,2), FOLD_PER numeric(9,2),
  ITEM_CODE int, IT_AMOUNT numeric(18,2), IT_CASES numeric(18,2), IT_CUT numeric(18,2),
  IT_DISC1 varchar(50), IT_DISC2 varchar(50), IT_FLD numeric(18,2), IT_KGS numeric(18,3),
  IT_NET_AMOUNT numeric(18,2), IT_PACKING varchar(50), IT_PACK_PCS numeric(18,2),
  IT_PCS numeric(18,2), IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_RATE numeric(18,2),
  NCBILL_NO varchar(50), RD_AMT1 numeric(18,2), RD_RATE1 numeric(18,2), STOCK_CP varchar(50),
  TR_CODE int, TR_TYPE varchar(50), UNIT_CODE int, XX_ENT_NO int, XX_SL_ORD_NO varchar(50),
  XX_SL_ORD_SRNO int, XX_SR_NO int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE T_AGENCY_OS_BILL (
  CO_PATH varchar(100) NOT NULL, SP_TYPE varchar(50) NOT NULL, ENT_NO int NOT NULL,
  OPEN_CLOSE varchar(10), PEND varchar(10),
  PRIMARY KEY (CO_PATH, SP_TYPE, ENT_NO)
);

CREATE TABLE T_AGENCY_TRANDATA (
  CO_PATH varchar(100) NOT NULL, SP_TYPE varchar(50) NOT NULL, ENT_NO int NOT NULL,
  SR_NO int NOT NULL, ACC_PAY varchar(10), AC_CODE int, BILL_NO int, CBJ varchar(10), CB_ENT int,
  CHQ_CODE int, CHQ_DD_NO varchar(50), CHQ_SELE int, CO_CODE int, CR_AMOUNT numeric(18,2),
  CR_AMT numeric(18,2), DB_AMT numeric(18,2), DR_AMOUNT numeric(18,2), ENT_DATE datetime,
  NCBILL_NO varchar(50), PEND varchar(10), REMARK_1 varchar(250), REMARK_2 varchar(250),
  TIK_UN int, TR_CODE int, TR_TYPE varchar(50),
  PRIMARY KEY (CO_PATH, SP_TYPE, ENT_NO, SR_NO)
);

CREATE TABLE T_AGENCY_UNADJUST (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, STATUS varchar(10), TO_ADJUSTED_ENTNO int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_CASH_MN (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, ACC_BILL varchar(10), AC_CODE int,
  BRK_CODE int, CHQ_CODE int, CHQ_DATE datetime, CHQ_NO varchar(50), CHQ_PAYNAME varchar(100),
  CHQ_RETURN bit, CHQ_STK varchar(50), COMMI_AMT numeric(18,2), COMMI_PER numeric(9,2),
  CO_CODE int, CREATED_BY varchar(50), CREATED_TIME datetime, CSRAL_NO varchar(50),
  INT_BRANCH_NO varchar(50), LOCK_ENTRY varchar(10), MODIFY_BY varchar(50), MODIFY_TIME datetime,
  NCSRAL_NO varchar(50), NEWCBFORM varchar(50), ON_AMOUNT varchar(50), OPEN_CLOSE varchar(10),
  PEND varchar(10), REC_AMT numeric(18,2), REC_DATE datetime, REC_PAY varchar(10),
  REC_UNPAID numeric(18,2), REMARK_1 varchar(250), REMARK_2 varchar(250), RT_DATE datetime,
  SLIP_NO varchar(50), SRAL_NO int, TO_ADJUSTED_ENTNO int, TR_CODE int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_CASH_RPD (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, NO_SR int NOT NULL,
  AC_ADLS_CODE6 numeric(18,2), AC_ADLS_CODE7 numeric(18,2), AC_CODE int, ADJUST numeric(18,2),
  AMT_1 numeric(18,2), AMT_2 numeric(18,2), AMT_3 numeric(18,2), AMT_4 numeric(18,2),
  AMT_5 numeric(18,2), AMT_6 numeric(18,2), AMT_7 numeric(18,2), AMT_BC numeric(18,2),
  BILL_AMT numeric(18,2), BILL_DATE datetime, CLOSEBILL varchar(50), CO_CODE int,
  FROM_ADJUSTED_ENTNO int, FROM_ADJUSTED_SPTYPE varchar(50), INVOICE varchar(50), NEW varchar(10),
  OS_DAYS numeric(18,2), OUT_AMT numeric(18,2), PART_RECRG numeric(18,2), PER_1 numeric(9,2),
  PER_2 numeric(9,2), PER_3 numeric(9,2), PER_4 numeric(9,2), PER_5 numeric(9,2),
  PER_6 numeric(9,2), PER_7 numeric(9,2), PER_BC numeric(9,2), PM_1 varchar(50), PM_2 varchar(50),
  PM_3 varchar(50), PM_4 varchar(50), PM_5 varchar(50), PM_6 varchar(50), PM_7 varchar(50),
  RC_REM varchar(50), RD_PEND varchar(50), RD_PQ varchar(50), RD_TO_PCS numeric(18,2),
  RD_TO_QTY numeric(18,3), REC_AMT numeric(18,2), RG_PEND varchar(50), SELEC varchar(50),
  SP_TYPE varchar(50), SRAL_NO int, STATUS varchar(10), TAXABLE_AMT numeric(18,2),
  TDS_AMT numeric(18,2), TOT_DISC numeric(18,2), XX_ENT int,
  PRIMARY KEY (CO_PATH, ENT_NO, NO_SR)
);

CREATE TABLE T_COMMI_MN (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, BILL_AMT numeric(18,2), BR1_CODE int,
  BR_CODE int, COMMI_AMT numeric(18,2), COMMI_PER numeric(9,2), CVOU_NO varchar(50),
  NCVOU_NO varchar(50), REMARK_1 varchar(250), REMARK_2 varchar(250), TEXT_ONAMT varchar(50),
  VOU_DATE datetime, VOU_NO int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_COMMI_RPD (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, NO_SR int NOT NULL, AC_CODE int,
  BILL_AMT numeric(18,2), BILL_DATE datetime, COMMI_AMT numeric(18,2), COMMI_PER numeric(9,2),
  NCBILL_NO varchar(50), NCVOU_NO varchar(50), OLD_NEW varchar(10), PAID_DATE datetime,
  REMARK_1 varchar(250), TYPE varchar(50), XX_ENTNO int,
  PRIMARY KEY (CO_PATH, ENT_NO, NO_SR)
);

CREATE TABLE T_JV_GST (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, A2_BILLNO varchar(50), BILL_DATE datetime,
  BRK_NCBILL_NO varchar(50), CGST_AMT numeric(18,2), CGST_PER numeric(9,2), CHEQUE_NO varchar(50),
  CO_CODE int, CR_AMOUNT numeric(18,2), CR_CODE int, DR_AMOUNT numeric(18,2), DR_CODE int,
  ENT_DATE datetime, EXP_INC varchar(50), FINAL_AMT numeric(18,2), GST_CODE int,
  GST_TYPE varchar(50), HSN_CODE varchar(50), IGST_AMT numeric(18,2), IGST_PER numeric(9,2),
  NCBILL_NO varchar(50), NET_AMOUNT numeric(18,2), NOTE_ADJ_BILLNO varchar(250),
  OPEN_CLOSE varchar(10), PARTY_VDT varchar(50), PARTY_VNO varchar(50), QUC varchar(50),
  REASON_ISSNOTE varchar(250), REMARK_1 varchar(250), REMARK_2 varchar(250),
  ROUND_OFF numeric(18,2), RVRS_CHRG_AMT numeric(18,2), RVRS_CHRG_YN varchar(50),
  SGST_AMT numeric(18,2), SGST_PER numeric(9,2), SL_PU varchar(50), TDS_AMT numeric(18,2),
  TDS_CODE int, TDS_DATE datetime, TDS_PER numeric(9,2), TDS_REMARK varchar(250),
  TOTGST_AMT numeric(18,2), TOTGST_PER numeric(9,2), TO_ADJUSTED_ENTNO int, TY_CODE int,
  VOU_NO int, V_TYPE varchar(50),
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_JV_GST_BILL (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SP_TYPE varchar(50) NOT NULL,
  XX_ENT int NOT NULL, NEW varchar(10), ADJUST numeric(18,2),
  PRIMARY KEY (CO_PATH, ENT_NO, SP_TYPE, XX_ENT)
);

CREATE TABLE T_OS_BILL (
  CO_PATH varchar(100) NOT NULL, SP_TYPE varchar(50) NOT NULL, ENT_NO int NOT NULL, AC_CODE int,
  BRK_NCBILL_NO varchar(50), OPEN_CLOSE varchar(10), PEND varchar(10), SPO varchar(10),
  PRIMARY KEY (CO_PATH, SP_TYPE, ENT_NO)
);

CREATE TABLE T_PURCHASE (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, ADD_AMT1 numeric(18,2),
  ADD_AMT1_HEAD varchar(100), AL_HEAD1 varchar(100), AL_HEAD2 varchar(100), AMT_1 numeric(18,2),
  AMT_2 numeric(18,2), AMT_3 numeric(18,2), AMT_4 numeric(18,2), AMT_5 numeric(18,2),
  AMT_6 numeric(18,2), AMT_7 numeric(18,2), BILL_DATE datetime, BR_CODE int,
  CESS_AMT numeric(18,2), CESS_PER numeric(9,2), CGST_AMT numeric(18,2), CGST_PER numeric(9,2),
  CHLN_DATE datetime, CO_CODE int, CREATED_BY varchar(50), CREATED_TIME datetime, DL_CODE int,
  DUE_DATE datetime, DUE_DAYS int, EDU_AMT numeric(18,2), EDU_PER numeric(9,2),
  EXTRA_ADDLESS numeric(18,2), FREIGHT numeric(18,2), HASTE varchar(10), IGST_AMT numeric(18,2),
  IGST_PER numeric(9,2), ITC_ELIGI varchar(50), LAST_YEAR varchar(50), LOT_NO varchar(50),
  LR_DATE datetime, LR_NO varchar(50), MODIFY_BY varchar(50), MODIFY_TIME datetime,
  NCBILL_NO varchar(50), NCCHLN_NO varchar(50), NET_TOT numeric(18,2), ON_TDS_AMT numeric(18,2),
  OPEN_CLOSE varchar(10), ORD_DATE datetime, ORD_NO varchar(50), ORD_NO_NEW varchar(50),
  OTH_TR_CODE int, PER_1 numeric(9,2), PER_2 numeric(9,2), PER_3 numeric(9,2), PER_4 numeric(9,2),
  PER_5 numeric(9,2), PER_6 numeric(9,2), PER_7 numeric(9,2), PM_1 varchar(50), PM_2 varchar(50),
  PM_3 varchar(50), PM_4 varchar(50), PM_5 varchar(50), PM_6 varchar(50), PM_7 varchar(50),
  RD_AMT1 numeric(18,2), REMARK_1 varchar(250), REMARK_2 varchar(250), ROUND_OFF numeric(18,2),
  RVRS_CHRG_AMT numeric(18,2), RVRS_CHRG_YN varchar(50), SEND_ENTNO int, SGC varchar(50),
  SGST_AMT numeric(18,2), SGST_PER numeric(9,2), SL_BILLNO varchar(50), SRAL_NO int,
  STATUS varchar(10), ST_CODE int, SUB_TOT numeric(18,2), TAXABLE_AMT numeric(18,2),
  TCS_AMT numeric(18,2), TCS_PER numeric(9,2), TDS_AMT numeric(18,2), TDS_CODE int,
  TDS_DATE datetime, TDS_PER numeric(9,2), TO_KGS numeric(18,3), TO_PCS int, TO_QTY numeric(18,3),
  TO_QTY1 numeric(18,3), TRNS_CODE int, TR_CODE int, TY_CODE int, T_ADD numeric(18,2),
  T_LESS numeric(18,2), T_TDS_AMT numeric(18,2), T_TDS_PER numeric(9,2), WEIGHT numeric(18,3),
  XX_ENTNO int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_PU_DT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, NO_SR int NOT NULL,
  COLOUR_CODE int, CO_CODE int, CP varchar(10), FR_AMT numeric(18,2), FR_DATE datetime,
  ITEM_COLOUR varchar(50), ITEM_SERIALNO varchar(50), IT_DT_NETQTY numeric(18,3),
  IT_DT_PCS numeric(18,2), PCS numeric(18,2), QTY numeric(18,3), REMARK_1 varchar(250),
  SIZE_CODE int, SRAL_NO int, TOTAL_QTY numeric(18,2), TR_CODE int, WEIGHT numeric(18,3),
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO, NO_SR)
);

CREATE TABLE T_PU_ITEM (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, ADD_AMT1 numeric(18,2),
  ADD_PER1 numeric(9,2), BILL_DATE datetime, CESS_A numeric(18,2), CESS_P numeric(9,2),
  CGST_A numeric(18,2), CGST_P numeric(9,2), CO_CODE int, DISC_AMT1 numeric(18,2),
  DISC_AMT2 numeric(18,2), DISC_AMT3 numeric(18,2), DISC_AMT5 numeric(18,2),
  DISC_PER1 numeric(9,2), DISC_PER2 numeric(9,2), DISC_PER3 numeric(9,2), DISC_PER5 numeric(9,2),
  DIS_AMT1 numeric(18,2), DIS_AMT2 numeric(18,2), DIS_PER1 numeric(9,2), DIS_PER2 numeric(9,2),
  FOLD_AMT numeric(18,2), FOLD_PER numeric(9,2), HSN_CODE varchar(50), IGST_A numeric(18,2),
  IGST_P numeric(9,2), ITEM_CODE int, IT_ADLS numeric(18,2), IT_AMOUNT numeric(18,2),
  IT_CHADTI numeric(18,2), IT_CUT numeric(18,2), IT_DISC1 varchar(50), IT_DISC2 varchar(50),
  IT_DISC3 varchar(50), IT_DISC4 varchar(50), IT_DISC5 varchar(50), IT_DISC6 varchar(50),
  IT_FINAL numeric(18,2), IT_FLD numeric(18,2), IT_KGS numeric(18,3), IT_MRP numeric(18,2),
  IT_NET_AMOUNT numeric(18,2), IT_PCS numeric(18,2), IT_QTY numeric(18,3), IT_QTY1 numeric(18,3),
  IT_RATE numeric(18,2), IT_TAXABLE numeric(18,2), NCBILL_NO varchar(50), NET_MRP numeric(18,2),
  RD_AMT1 numeric(18,2), RD_RATE1 numeric(18,2), SGC varchar(50), SGST_A numeric(18,2),
  SGST_P numeric(9,2), STOCK_CP varchar(50), TOT_GST_A numeric(18,2), TOT_GST_P numeric(9,2),
  TR_CODE int, TR_TYPE varchar(50), UNIT_CODE int, VAT_AMT1 numeric(18,2), VAT_AMT2 numeric(18,2),
  VAT_PER1 numeric(9,2), VAT_PER2 numeric(9,2), XX_ENT_NO int, XX_SR_NO int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE T_SALES (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, ACK_DATE datetime, ACK_NO varchar(50),
  AC_CODE int, ADD_AMT1 numeric(18,2), ADD_AMT1_HEAD varchar(100), ADD_AMT3_HEAD varchar(100),
  AL_HEAD1 varchar(100), AL_HEAD2 varchar(100), AL_HEAD3_RD varchar(100), AMT_1 numeric(18,2),
  AMT_2 numeric(18,2), AMT_3 numeric(18,2), AMT_4 numeric(18,2), AMT_5 numeric(18,2),
  AMT_6 numeric(18,2), AMT_7 numeric(18,2), BALE_NO_INT int, BILL_DATE datetime, BILL_NO int,
  BOOK_NO int, BRKCOMMI_PER numeric(9,2), BRK_NCBILL_NO varchar(50), BR_CODE int,
  CBILL_NO varchar(50), CCHLN_NO varchar(50), CESS_AMT numeric(18,2), CESS_PER numeric(9,2),
  CGST_AMT numeric(18,2), CGST_PER numeric(9,2), CHLN_DATE datetime, CHLN_NO int, CO_CODE int,
  CREATED_BY varchar(50), CREATED_TIME datetime, DL_CODE int, DOLLAR_RATE numeric(18,2),
  DUE_DATE datetime, DUE_DAYS int, EWAY_DATE datetime, EWAY_DATE_UPTO datetime,
  EWAY_NO varchar(50), FREIGHT numeric(18,2), HASTE varchar(10), IGST_AMT numeric(18,2),
  IGST_PER numeric(9,2), IRN varchar(250), LOT_NO varchar(50), LR_DATE datetime, LR_NO varchar(50),
  MODIFY_BY varchar(50), MODIFY_TIME datetime, NCBILL_NO varchar(50), NCCHLN_NO varchar(50),
  NET_TOT numeric(18,2), ON_TDS_AMT numeric(18,2), OPEN_CLOSE varchar(10), ORD_DATE datetime,
  ORD_NO varchar(50), PER_1 numeric(9,2), PER_2 numeric(9,2), PER_3 numeric(9,2),
  PER_4 numeric(9,2), PER_5 numeric(9,2), PER_6 numeric(9,2), PER_7 numeric(9,2), PM_1 varchar(50),
  PM_2 varchar(50), PM_3 varchar(50), PM_4 varchar(50), PM_5 varchar(50), PM_6 varchar(50),
  PM_7 varchar(50), PRINT_COPY int, RD_AMT1 numeric(18,2), REMARK_1 varchar(250),
  REMARK_2 varchar(250), REMARK_3 varchar(250), ROUND_OFF numeric(18,2), SEND_ENTNO int,
  SGC varchar(50), SGST_AMT numeric(18,2), SGST_PER numeric(9,2), SLAB_CODE numeric(18,2),
  SL_STATE_CODE int, SRAL_NO int, STATUS varchar(10), ST_CODE int, SUB_TOT numeric(18,2),
  TAXABLE_AMT numeric(18,2), TCS_AMT numeric(18,2), TCS_PER numeric(9,2), TOT_GST_PER numeric(9,2),
  TO_KGS numeric(18,3), TO_PCS int, TO_QTY numeric(18,3), TO_QTY1 numeric(18,3), TRNS_CODE int,
  TR_CODE int, TXA_GST_AMT numeric(18,2), TY_CODE int, T_ADD numeric(18,2), T_LESS numeric(18,2),
  T_TDS_AMT numeric(18,2), T_TDS_PER numeric(9,2), WEIGHT numeric(18,3),
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_SLR_DT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_SLR_ITEM (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, ADD_AMT1 numeric(18,2),
  BILL_DATE datetime, CESS_A numeric(18,2), CESS_P numeric(9,2), CGST_A numeric(18,2),
  CGST_P numeric(9,2), CO_CODE int, DISC_AMT1 numeric(18,2), DISC_AMT2 numeric(18,2),
  DISC_AMT3 numeric(18,2), DISC_PER1 numeric(9,2), DISC_PER2 numeric(9,2), DISC_PER3 numeric(9,2),
  DIS_AMT1 numeric(18,2), DIS_AMT2 numeric(18,2), DIS_PER1 numeric(9,2), DIS_PER2 numeric(9,2),
  IGST_A numeric(18,2), IGST_P numeric(9,2), ITEM_CODE int, IT_ADLS numeric(18,2),
  IT_AMOUNT numeric(18,2), IT_CUT numeric(18,2), IT_DISC1 varchar(50), IT_DISC2 varchar(50),
  IT_DISC3 varchar(50), IT_DISC4 varchar(50), IT_DISC5 varchar(50), IT_DISC6 varchar(50),
  IT_FINAL numeric(18,2), IT_FLD numeric(18,2), IT_KGS numeric(18,3), IT_MRP numeric(18,2),
  IT_PCS numeric(18,2), IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_RATE numeric(18,2),
  IT_TAXABLE numeric(18,2), NCBILL_NO varchar(50), RD_AMT1 numeric(18,2), RD_RATE1 numeric(18,2),
  SGC varchar(50), SGST_A numeric(18,2), SGST_P numeric(9,2), TOT_GST_A numeric(18,2),
  TOT_GST_P numeric(9,2), TR_CODE int, TR_TYPE varchar(50), UNIT_CODE int, VAT_AMT1 numeric(18,2),
  VAT_PER1 numeric(9,2),
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE T_SL_DT (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, NO_SR int NOT NULL,
  COLOUR_CODE int, CO_CODE int, ITEM_CODE int, IT_CUT numeric(18,2), IT_DT_NETQTY numeric(18,3),
  IT_DT_PCS numeric(18,2), QTY numeric(18,3), REMARK_1 varchar(250), SIZE_CODE int, TR_CODE int,
  WEIGHT numeric(18,3),
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO, NO_SR)
);

CREATE TABLE T_SL_ITEM (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, SR_NO int NOT NULL, ADD_AMT1 numeric(18,2),
  ADD_PER1 numeric(9,2), BILL_DATE datetime, CESS_A numeric(18,2), CESS_P numeric(9,2),
  CGST_A numeric(18,2), CGST_P numeric(9,2), CO_CODE int, DISC_AMT1 numeric(18,2),
  DISC_AMT2 numeric(18,2), DISC_AMT3 numeric(18,2), DISC_PER1 numeric(9,2), DISC_PER2 numeric(9,2),
  DISC_PER3 numeric(9,2), DIS_AMT1 numeric(18,2), DIS_AMT2 numeric(18,2), DIS_PER1 numeric(9,2),
  DIS_PER2 numeric(9,2), FOLD_AMT numeric(18,2), FOLD_PER numeric(9,2), HSN_CODE varchar(50),
  IGST_A numeric(18,2), IGST_P numeric(9,2), INWARDPCS numeric(18,2), INWARDQTY numeric(18,3),
  INWARD_QTY numeric(18,3), ITEM_CODE int, IT_ADLS numeric(18,2), IT_AMOUNT numeric(18,2),
  IT_BALE numeric(18,2), IT_BL_PCS numeric(18,2), IT_CHADTI numeric(18,2), IT_CUT numeric(18,2),
  IT_DISC1 varchar(50), IT_DISC2 varchar(50), IT_DISC3 varchar(50), IT_DISC4 varchar(50),
  IT_DISC5 varchar(50), IT_DISC6 varchar(50), IT_FINAL numeric(18,2), IT_FLD numeric(18,2),
  IT_GRS_KGS numeric(18,3), IT_GRS_PCS numeric(18,2), IT_KGS numeric(18,3),
  IT_LESS_KGS numeric(18,3), IT_MRP numeric(18,2), IT_NET_AMOUNT numeric(18,2),
  IT_PCS numeric(18,2), IT_QTY numeric(18,3), IT_QTY1 numeric(18,3), IT_RATE numeric(18,2),
  IT_ROUND_OFF numeric(18,2), IT_RT_PCS numeric(18,2), IT_TAXABLE numeric(18,2),
  NCBILL_NO varchar(50), NET_MRP numeric(18,2), PARTYCHNO int, PLAINPCS numeric(18,2),
  PLAINQTY numeric(18,3), PU_BILLNO varchar(50), PU_CODE int, PU_LESSAMT1 numeric(18,2),
  PU_LESSPER1 numeric(18,2), PU_SRALNO int, RD_AMT1 numeric(18,2), RD_RATE1 numeric(18,2),
  REF_CHLNNO varchar(50), REF_LOTNO varchar(50), REF_ORDNO varchar(50), SECONDPCS numeric(18,2),
  SECONDQTY numeric(18,3), SGC varchar(50), SGST_A numeric(18,2), SGST_P numeric(9,2),
  SHORTPCS numeric(18,2), SHORTQTY numeric(18,3), SHTG_QTY numeric(18,3), STOCK_CP varchar(50),
  TOT_GST_A numeric(18,2), TOT_GST_P numeric(9,2), TR_CODE int, TR_TYPE varchar(50), UNIT_CODE int,
  VAT_AMT1 numeric(18,2), VAT_AMT2 numeric(18,2), VAT_PER1 numeric(9,2), VAT_PER2 numeric(9,2),
  VOUNO int, VOUSRNO numeric(18,2), XX_ENT_NO int, XX_SR_NO int,
  PRIMARY KEY (CO_PATH, ENT_NO, SR_NO)
);

CREATE TABLE T_SL_RETU (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, AL_HEAD1 varchar(100),
  AL_HEAD2 varchar(100), AMT_1 numeric(18,2), AMT_2 numeric(18,2), AMT_3 numeric(18,2),
  AMT_4 numeric(18,2), AMT_5 numeric(18,2), AMT_6 numeric(18,2), AMT_7 numeric(18,2),
  BILL_AMT numeric(18,2), BILL_DATE datetime, BRK_NCBILL_NO varchar(50), BR_CODE int,
  CESS_AMT numeric(18,2), CESS_PER numeric(9,2), CGST_AMT numeric(18,2), CGST_PER numeric(9,2),
  CHLN_DATE datetime, CO_CODE int, CREATED_BY varchar(50), CREATED_TIME datetime,
  DIFF_GST numeric(18,2), DL_CODE int, DUE_DATE datetime, DUE_DAYS int, FREIGHT numeric(18,2),
  HASTE varchar(10), IGST_AMT numeric(18,2), IGST_PER numeric(9,2), LR_DATE datetime,
  LR_NO varchar(50), MODIFY_BY varchar(50), MODIFY_TIME datetime, NCBILL_NO varchar(50),
  NCCHLN_NO varchar(50), NET_TOT numeric(18,2), NET_TOT_BILL numeric(18,2), OLD_NEW varchar(10),
  OPEN_CLOSE varchar(10), ORD_DATE datetime, ORD_NO varchar(50), PER_1 numeric(9,2),
  PER_2 numeric(9,2), PER_3 numeric(9,2), PER_4 numeric(9,2), PER_5 numeric(9,2),
  PER_6 numeric(9,2), PER_7 numeric(9,2), PM_1 varchar(50), PM_2 varchar(50), PM_3 varchar(50),
  PM_4 varchar(50), PM_5 varchar(50), PM_6 varchar(50), PM_7 varchar(50), REC_AMT numeric(18,2),
  REMARK_1 varchar(250), REMARK_2 varchar(250), ROUND_OFF numeric(18,2), SEND_ENTNO int,
  SGC varchar(50), SGST_AMT numeric(18,2), SGST_PER numeric(9,2), SL_STATE_CODE int, SRAL_NO int,
  SRAL_NOSR int, STATUS varchar(10), ST_CODE int, SUB_TOT numeric(18,2), TAXABLE_AMT numeric(18,2),
  TCS_AMT numeric(18,2), TCS_PER numeric(9,2), TO_KGS numeric(18,3), TO_PCS int,
  TO_QTY numeric(18,3), TO_QTY1 numeric(18,3), TRNS_CODE int, TR_CODE int, TY_CODE int,
  T_ADD numeric(18,2), T_LESS numeric(18,2), WEIGHT numeric(18,3), XX_ENT int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_TDS_BOOK (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, AC_CODE int, AMOUNT numeric(18,2),
  BSR_CODE varchar(50), CHALLAN_CP varchar(50), CHQ_DDNO varchar(50), CO_CODE int, CRT_DT datetime,
  EDU_A numeric(18,2), EDU_P numeric(9,2), ENT_DATE datetime, HD_CODE varchar(50),
  NCBILL_NO varchar(50), PAY_DATE datetime, REMARK_1 varchar(250), SP_TYPE varchar(50),
  SRAL_NO int, SUR_A numeric(18,2), SUR_P numeric(9,2), TAX_CD varchar(50), TDS_A numeric(18,2),
  TDS_AMT numeric(18,2), TDS_P numeric(9,2), TDS_PER numeric(9,2), TRNS_VOU varchar(50),
  XX_ENT int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

CREATE TABLE T_TRANDATA (
  CO_PATH varchar(100) NOT NULL, SP_TYPE varchar(50) NOT NULL, ENT_NO int NOT NULL,
  SR_NO int NOT NULL, ACC_PAY varchar(10), AC_CODE int, BILL_NO int, CBJ varchar(10), CB_ENT int,
  CHQ_CODE int, CHQ_DD_NO varchar(50), CHQ_SELE int, CO_CODE int, CR_AMOUNT numeric(18,2),
  CR_AMT numeric(18,2), DB_AMT numeric(18,2), DR_AMOUNT numeric(18,2), ENT_DATE datetime,
  NCBILL_NO varchar(50), PEND varchar(10), REMARK_1 varchar(250), REMARK_2 varchar(250),
  SRAL_NO int, TDS_AMT numeric(18,2), TIK_UN int, TR_CODE int, TR_TYPE varchar(50),
  PRIMARY KEY (CO_PATH, SP_TYPE, ENT_NO, SR_NO)
);

CREATE TABLE T_UNADJUST (
  CO_PATH varchar(100) NOT NULL, ENT_NO int NOT NULL, STATUS varchar(10), TO_ADJUSTED_ENTNO int,
  PRIMARY KEY (CO_PATH, ENT_NO)
);

-- The views add the display names that each GetDataObj reads beside the table's own columns.
-- Every code is looked up in its master of the same company; a missing master row gives NULL.
-- EXP_VNO (T_CASH_MN) and LOT_NO (T_SL_RETU) are read but stored in no table: NULL.

GO
CREATE VIEW VW_I_CUT_MAIN AS
SELECT
  M.*,
  P.AC_NAME AS J_NAME,
  I.ITEM_NAME AS GP_ITEM,
  C.AC_NAME AS CUT_AC_NAME
FROM I_CUT_MAIN M
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_IT_MAST I ON I.CO_PATH = M.CO_PATH AND I.ITEM_CODE = M.GP_CODE
LEFT JOIN MST_AC_MAST C ON C.CO_PATH = M.CO_PATH AND C.AC_CODE = M.CUT_AC_CODE;

GO
CREATE VIEW VW_I_DIGITAL_INWARD AS
SELECT
  M.*,
  B.AC_NAME AS BOOKNAME,
  P.AC_NAME AS PARTYNAME,
  R.AC_NAME AS BROKERNAME
FROM I_DIGITAL_INWARD M
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE;

GO
CREATE VIEW VW_I_EMB_INWARD AS
SELECT
  M.*,
  B.AC_NAME AS BOOKNAME,
  P.AC_NAME AS PARTYNAME,
  R.AC_NAME AS BROKERNAME
FROM I_EMB_INWARD M
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE;

GO
CREATE VIEW VW_I_JOB_ISSUE AS
SELECT
  M.*,
  J.AC_NAME AS J_NAME,
  P.AC_NAME AS P_NAME,
  I.ITEM_NAME AS ITEM_NAME,
  R.AC_NAME AS B_NAME,
  T.TRNS_NAME AS TRNS_NAME
FROM I_JOB_ISSUE M
LEFT JOIN MST_AC_MAST J ON J.CO_PATH = M.CO_PATH AND J.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.PU_CODE
LEFT JOIN MST_IT_MAST I ON I.CO_PATH = M.CO_PATH AND I.ITEM_CODE = M.ITEM_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE;

GO
CREATE VIEW VW_I_MILL_CH AS
SELECT
  M.*,
  J.AC_NAME AS J_NAME,
  P.AC_NAME AS P_NAME,
  I.ITEM_NAME AS ITEM_NAME,
  F.ITEM_NAME AS FINISH_ITEM,
  R.AC_NAME AS BR_NAME
FROM I_MILL_CH M
LEFT JOIN MST_AC_MAST J ON J.CO_PATH = M.CO_PATH AND J.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.PU_CODE
LEFT JOIN MST_IT_MAST I ON I.CO_PATH = M.CO_PATH AND I.ITEM_CODE = M.ITEM_CODE
LEFT JOIN MST_IT_MAST F ON F.CO_PATH = M.CO_PATH AND F.ITEM_CODE = M.FINISH_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE;

GO
CREATE VIEW VW_I_SL_CHALLAN AS
SELECT
  M.*,
  P.AC_NAME AS P_NAME,
  D.AC_NAME AS D_NAME,
  R.AC_NAME AS B_NAME,
  S.ST_NAME AS ST_NAME,
  T.TRNS_NAME AS TRNS_NAME,
  Y.MST_NAME AS TYPE
FROM I_SL_CHALLAN M
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST D ON D.CO_PATH = M.CO_PATH AND D.AC_CODE = M.DL_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_STATION S ON S.CO_PATH = M.CO_PATH AND S.ST_CODE = M.ST_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE
LEFT JOIN MST_TYPE Y ON Y.CO_PATH = M.CO_PATH AND Y.MST_CODE = M.TY_CODE;

GO
CREATE VIEW VW_L_BEAM_ENTRY AS
SELECT
  M.*,
  I.ITEM_NAME AS ITEM_NAME,
  A.AC_NAME AS MAKER_NAME,
  P.AC_NAME AS SPREADER_NAME
FROM L_BEAM_ENTRY M
LEFT JOIN MST_IT_MAST I ON I.CO_PATH = M.CO_PATH AND I.ITEM_CODE = M.ITEM_CODE
LEFT JOIN MST_AC_MAST A ON A.CO_PATH = M.CO_PATH AND A.AC_CODE = M.MAKER_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.SPREADER_CODE;

GO
CREATE VIEW VW_MST_ACG_MAST AS
SELECT
  M.*,
  G.GRAC_HEAD AS MN_NAME
FROM MST_ACG_MAST M
LEFT JOIN MST_ACG_MAST G ON G.GRAC_CODE = M.PRIMARY_CD;

GO
CREATE VIEW VW_MST_AC_MAIN_MAST AS
SELECT
  M.*,
  R.AC_NAME AS BROKER_NAME,
  G.GRAC_HEAD AS GRAC_HEAD,
  S.ST_NAME AS ST_NAME,
  T.TRNS_NAME AS TRNS_NAME
FROM MST_AC_MAIN_MAST M
LEFT JOIN MST_AC_MAIN_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_ACG_MAST G ON G.GRAC_CODE = M.GRAC_CODE
LEFT JOIN MST_STATION S ON S.CO_PATH = M.CO_PATH AND S.ST_CODE = M.ST_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE;

GO
CREATE VIEW VW_AC_MAST AS
SELECT
  M.*,
  A.AREA_NAME AS AREA_NAME,
  K.BOOK_NAME AS BOOK,
  R.AC_NAME AS B_NAME,
  G.GRAC_HEAD AS GRAC_HEAD,
  N.MAIN_NAME AS MN_NAME,
  L.AC_NAME AS SALESMN_NAME,
  S.ST_NAME AS ST_NAME,
  T.TRNS_NAME AS TRNS_NAME,
  Y.MST_NAME AS TY_NAME
FROM MST_AC_MAST M
LEFT JOIN MST_AREA A ON A.CO_PATH = M.CO_PATH AND A.AREA_CODE = M.AREA_CODE
LEFT JOIN MST_BOOK_MN K ON K.BOOK_CODE = M.BOOK_CD
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_ACG_MAST G ON G.GRAC_CODE = M.GRAC_CODE
LEFT JOIN MST_MN_GRP N ON N.CO_PATH = M.CO_PATH AND N.MAIN_CODE = M.MN_CODE
LEFT JOIN MST_AC_MAST L ON L.CO_PATH = M.CO_PATH AND L.AC_CODE = M.SALESMN_CODE
LEFT JOIN MST_STATION S ON S.CO_PATH = M.CO_PATH AND S.ST_CODE = M.ST_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE
LEFT JOIN MST_TYPE Y ON Y.CO_PATH = M.CO_PATH AND Y.MST_CODE = M.TY_CODE;

GO
CREATE VIEW VW_MST_CHQ_OPENING AS
SELECT
  M.*,
  P.AC_NAME AS AC_NAME,
  B.AC_NAME AS BOOK,
  K.MST_NAME AS PBANK
FROM MST_CHQ_OPENING M
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_DRAW_BANK K ON K.CO_PATH = M.CO_PATH AND K.MST_CODE = M.CHQ_CODE;

GO
CREATE VIEW VW_MST_IT_MAST AS
SELECT
  M.*,
  G.GRIT_NAME AS GRIT_NAME,
  U.UNIT_NAME AS UNIT_NAME
FROM MST_IT_MAST M
LEFT JOIN MST_ITG_MAST G ON G.CO_PATH = M.CO_PATH AND G.GRIT_CODE = M.GRIT_CODE
LEFT JOIN MST_UNIT U ON U.CO_PATH = M.CO_PATH AND U.UNIT_CODE = M.UNIT_CODE;

GO
CREATE VIEW VW_MST_ONLN_KEY AS
SELECT
  M.*,
  S.ST_NAME AS ST_NAME,
  T.TRNS_NAME AS TRNS_NAME
FROM MST_ONLN_KEY M
LEFT JOIN MST_STATION S ON S.CO_PATH = M.CO_PATH AND S.ST_CODE = M.ST_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE;

GO
CREATE VIEW VW_TT_CALL_BOOK AS
SELECT
  M.*,
  P.AC_NAME AS P_NAME,
  S.ST_NAME AS ST_NAME,
  A.AC_NAME AS ATTEND_BY_NAME,
  N.AC_NAME AS ATTEND_NXT_NAME
FROM TT_CALL_BOOK M
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_STATION S ON S.CO_PATH = P.CO_PATH AND S.ST_CODE = P.ST_CODE
LEFT JOIN MST_AC_MAST A ON A.CO_PATH = M.CO_PATH AND A.AC_CODE = M.ATTEND_BY_CD
LEFT JOIN MST_AC_MAST N ON N.CO_PATH = M.CO_PATH AND N.AC_CODE = M.ATTEND_NXT_CD;

GO
CREATE VIEW VW_T_AGENCY AS
SELECT
  M.*,
  B.AC_NAME AS BOOK,
  P.AC_NAME AS BUYER,
  D.AC_NAME AS SUPPLIER,
  R.AC_NAME AS B_NAME,
  S.ST_NAME AS ST_NAME,
  T.TRNS_NAME AS TRNS_NAME
FROM T_AGENCY M
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST D ON D.CO_PATH = M.CO_PATH AND D.AC_CODE = M.DL_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_STATION S ON S.CO_PATH = M.CO_PATH AND S.ST_CODE = M.ST_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE;

GO
CREATE VIEW VW_T_AGENCY_CASH_MN AS
SELECT
  M.*,
  P.AC_NAME AS AC_NAME,
  B.AC_NAME AS BOOK,
  R.AC_NAME AS BRK_AC_NAME,
  M.NCSRAL_NO AS NCBILL_NO,
  K.MST_NAME AS PBANK,
  D.AC_NAME AS SUPPLIER
FROM T_AGENCY_CASH_MN M
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BRK_AC_CODE
LEFT JOIN MST_DRAW_BANK K ON K.CO_PATH = M.CO_PATH AND K.MST_CODE = M.CHQ_CODE
LEFT JOIN MST_AC_MAST D ON D.CO_PATH = M.CO_PATH AND D.AC_CODE = M.SUP_CODE;

GO
CREATE VIEW VW_T_AGENCY_COMMI_MN AS
SELECT
  M.*,
  P.AC_NAME AS AC_NAME,
  B.AC_NAME AS BOOK,
  K.MST_NAME AS PBANK
FROM T_AGENCY_COMMI_MN M
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_DRAW_BANK K ON K.CO_PATH = M.CO_PATH AND K.MST_CODE = M.CHQ_CODE;

GO
CREATE VIEW VW_T_CASH_MN AS
SELECT
  M.*,
  P.AC_NAME AS AC_NAME,
  B.AC_NAME AS BOOK,
  R.AC_NAME AS BRK_NAME,
  CAST(NULL AS varchar(50)) AS EXP_VNO,
  K.MST_NAME AS PBANK
FROM T_CASH_MN M
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BRK_CODE
LEFT JOIN MST_DRAW_BANK K ON K.CO_PATH = M.CO_PATH AND K.MST_CODE = M.CHQ_CODE;

GO
CREATE VIEW VW_T_COMMI_MN AS
SELECT
  M.*,
  R.AC_NAME AS BR_NAME,
  Q.AC_NAME AS BR1_NAME,
  M.BILL_AMT AS TOT_BILLAMT,
  M.COMMI_AMT AS TOT_COMMI_AMT
FROM T_COMMI_MN M
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_AC_MAST Q ON Q.CO_PATH = M.CO_PATH AND Q.AC_CODE = M.BR1_CODE;

GO
CREATE VIEW VW_T_JV_GST AS
SELECT
  M.*,
  D.AC_NAME AS DR_NAME,
  C.AC_NAME AS CR_NAME,
  X.AC_NAME AS TDS_NAME,
  G.AC_NAME AS GST_TYPE_AC
FROM T_JV_GST M
LEFT JOIN MST_AC_MAST D ON D.CO_PATH = M.CO_PATH AND D.AC_CODE = M.DR_CODE
LEFT JOIN MST_AC_MAST C ON C.CO_PATH = M.CO_PATH AND C.AC_CODE = M.CR_CODE
LEFT JOIN MST_AC_MAST X ON X.CO_PATH = M.CO_PATH AND X.AC_CODE = M.TDS_CODE
LEFT JOIN MST_AC_MAST G ON G.CO_PATH = M.CO_PATH AND G.AC_CODE = M.GST_CODE;

GO
CREATE VIEW VW_T_PURCHASE AS
SELECT
  M.*,
  B.AC_NAME AS BOOK,
  P.AC_NAME AS P_NAME,
  D.AC_NAME AS D_NAME,
  R.AC_NAME AS B_NAME,
  S.ST_NAME AS ST_NAME,
  T.TRNS_NAME AS TRNS_NAME,
  Y.MST_NAME AS TYPE
FROM T_PURCHASE M
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST D ON D.CO_PATH = M.CO_PATH AND D.AC_CODE = M.DL_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_STATION S ON S.CO_PATH = M.CO_PATH AND S.ST_CODE = M.ST_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE
LEFT JOIN MST_TYPE Y ON Y.CO_PATH = M.CO_PATH AND Y.MST_CODE = M.TY_CODE;

GO
CREATE VIEW VW_T_SALES AS
SELECT
  M.*,
  B.AC_NAME AS BOOK,
  P.AC_NAME AS P_NAME,
  D.AC_NAME AS D_NAME,
  R.AC_NAME AS B_NAME,
  S.ST_NAME AS ST_NAME,
  T.TRNS_NAME AS TRNS_NAME,
  Y.MST_NAME AS TYPE
FROM T_SALES M
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST D ON D.CO_PATH = M.CO_PATH AND D.AC_CODE = M.DL_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_STATION S ON S.CO_PATH = M.CO_PATH AND S.ST_CODE = M.ST_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE
LEFT JOIN MST_TYPE Y ON Y.CO_PATH = M.CO_PATH AND Y.MST_CODE = M.TY_CODE;

GO
CREATE VIEW VW_T_SL_RETU AS
SELECT
  M.*,
  B.AC_NAME AS BOOK,
  P.AC_NAME AS P_NAME,
  D.AC_NAME AS D_NAME,
  R.AC_NAME AS B_NAME,
  S.ST_NAME AS ST_NAME,
  T.TRNS_NAME AS TRNS_NAME,
  Y.MST_NAME AS TYPE,
  CAST(NULL AS varchar(50)) AS LOT_NO
FROM T_SL_RETU M
LEFT JOIN MST_AC_MAST B ON B.CO_PATH = M.CO_PATH AND B.AC_CODE = M.TR_CODE
LEFT JOIN MST_AC_MAST P ON P.CO_PATH = M.CO_PATH AND P.AC_CODE = M.AC_CODE
LEFT JOIN MST_AC_MAST D ON D.CO_PATH = M.CO_PATH AND D.AC_CODE = M.DL_CODE
LEFT JOIN MST_AC_MAST R ON R.CO_PATH = M.CO_PATH AND R.AC_CODE = M.BR_CODE
LEFT JOIN MST_STATION S ON S.CO_PATH = M.CO_PATH AND S.ST_CODE = M.ST_CODE
LEFT JOIN MST_TR_PORT T ON T.CO_PATH = M.CO_PATH AND T.TRNS_CODE = M.TRNS_CODE
LEFT JOIN MST_TYPE Y ON Y.CO_PATH = M.CO_PATH AND Y.MST_CODE = M.TY_CODE;
