-- The tables of the pharmacy store's quotation page, with the masters it reads.
create table hospital (mh_code varchar(10) primary key, mhc_name varchar(100), hon_inventorydecimal integer);
create table pharmacystore (st_code varchar(10) primary key, mh_code varchar(10) references hospital, stc_name varchar(100),
  psn_grnqtydecimal integer, psn_purchtaxmrpwise char(1), psn_purissdays integer, psc_supp_item char(1));
create table users (us_code varchar(10) primary key, usc_name varchar(100));
create table usermenu (mh_code varchar(10), us_code varchar(10) references users, cmenu_module varchar(10), cmenu_uniqueid varchar(60));
create table finyear (fy_code varchar(10) primary key, fyd_from date, fyd_to date);
create table supplier (su_code varchar(10) primary key, suc_name varchar(100));
create table supplierstore (su_code varchar(10) references supplier, st_code varchar(10) references pharmacystore);
create table medmanuf (mf_code varchar(10) primary key, mfc_desc varchar(100), mfc_alias varchar(20));
create table medcategory (mc_code varchar(10) primary key, mcc_alias varchar(20), mcc_stockable char(1), mcc_batchrqd char(1));
create table units (un_code varchar(10) primary key, unc_alias varchar(20));
create table meddesc (it_code varchar(20) primary key, itc_desc varchar(200), itc_alias varchar(40), itc_strength varchar(40),
  itc_purtype char(1), itc_fretype char(1), itc_mrptype char(1), mc_code varchar(10) references medcategory,
  un_code varchar(10) references units, mf_code varchar(10) references medmanuf);
create table itemstore (it_code varchar(20) references meddesc, st_code varchar(10) references pharmacystore,
  itn_qoh numeric(18,4), itn_lprate numeric(18,4), itn_mrp numeric(18,4), itn_originalmrp numeric(18,4));
create table supplieritem (su_code varchar(10) references supplier, it_code varchar(20) references meddesc);
create table taxes (tx_code varchar(10) primary key, txc_desc varchar(100), txn_purper numeric(9,4), txn_mrpper numeric(9,4),
  txn_salper numeric(9,4), txc_freeqtytax char(1));

create sequence quotationmastsupp_seq;
create table quotationmastsupp (quc_slno integer primary key, qu_no varchar(20) not null, quc_stcode varchar(10), quc_mhcode varchar(10),
  quc_finyear varchar(10), qud_date date, qud_expiry date, quc_mfcode varchar(10), su_code varchar(10), quc_desc varchar(200),
  qun_amount numeric(18,4), qun_tax numeric(18,4), qun_discount numeric(18,4), us_code varchar(10), qud_entrydate timestamp,
  quc_cancel char(1) default 'N', quc_cancelreason varchar(500), quc_canceluser varchar(10), qud_canceldate timestamp);
create table quotationdetsupp (qun_slno serial primary key, quc_slno integer references quotationmastsupp, it_code varchar(20),
  mf_code varchar(10), qun_qty numeric(18,4), qun_freeqty numeric(18,4), qun_rate numeric(18,4), qun_mrp numeric(18,4),
  tx_code varchar(10), qun_taxper numeric(9,4), quc_taxonmrp char(1), qun_taxamt numeric(18,4), qun_disper numeric(9,4),
  qun_disamt numeric(18,4), qun_netunitrate numeric(18,4), qun_netamt numeric(18,4), quc_cancel char(1), quc_mhcode varchar(10));
create table quotationeditlog (quc_slno integer references quotationmastsupp, qul_reason varchar(500), us_code varchar(10), qud_editdate timestamp);
-- Filled by the purchase's supplier selection, which uses saved quotations.
create table supplierselection (ss_slno serial primary key, quc_slno integer references quotationmastsupp, su_code varchar(10));
