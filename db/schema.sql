-- The CRM New Ticket page's tables (PostgreSQL).
CREATE TABLE hospitals (mh_code varchar(10) PRIMARY KEY, mhc_desc varchar(100) NOT NULL, mhc_central boolean NOT NULL DEFAULT false);
CREATE TABLE users (us_code varchar(20) PRIMARY KEY, usc_name varchar(100) NOT NULL);
CREATE TABLE user_hospitals (us_code varchar(20) REFERENCES users, mh_code varchar(10) REFERENCES hospitals, PRIMARY KEY (us_code, mh_code));
CREATE TABLE menus (cmenu_uniqueid varchar(40) PRIMARY KEY, cmc_module varchar(5) NOT NULL, cmc_kind varchar(5) NOT NULL);
CREATE TABLE user_menus (us_code varchar(20) REFERENCES users, mh_code varchar(10) REFERENCES hospitals,
    cmenu_uniqueid varchar(40) REFERENCES menus, PRIMARY KEY (us_code, mh_code, cmenu_uniqueid));
CREATE TABLE app_settings (as_key varchar(40) PRIMARY KEY, as_value varchar(500) NOT NULL);
CREATE TABLE scanned_file_stores (sf_code int PRIMARY KEY, sfc_ftppath varchar(200), sfc_ftppathusname varchar(50),
    sfc_ftppathpwd varchar(50), sfc_httppath varchar(200));
CREATE TABLE salutations (sa_code int PRIMARY KEY, sa_alias varchar(20) NOT NULL);
CREATE TABLE doctors (do_code varchar(10) PRIMARY KEY, doc_name varchar(100) NOT NULL, doc_dept varchar(50), mh_code varchar(10) REFERENCES hospitals);
CREATE TABLE patients (pt_no varchar(20) PRIMARY KEY, ptc_ptname varchar(100) NOT NULL, ptc_sex char(1) NOT NULL,
    ptn_yearage int NOT NULL DEFAULT 0, ptn_monthage int NOT NULL DEFAULT 0, ptn_dayage int NOT NULL DEFAULT 0,
    ptc_mobile varchar(25), sa_code int REFERENCES salutations, sf_code int REFERENCES scanned_file_stores);
CREATE TABLE visits (vs_slno serial PRIMARY KEY, pt_no varchar(20) REFERENCES patients, mh_code varchar(10) REFERENCES hospitals,
    do_code varchar(10) REFERENCES doctors, vsd_date timestamp);
CREATE TABLE consultations (cn_slno serial PRIMARY KEY, pt_no varchar(20) REFERENCES patients, mh_code varchar(10) REFERENCES hospitals,
    do_code varchar(10) REFERENCES doctors, cnd_date timestamp NOT NULL);
CREATE TABLE admissions (ip_no varchar(20) PRIMARY KEY, pt_no varchar(20) REFERENCES patients, mh_code varchar(10) REFERENCES hospitals,
    do_code varchar(10) REFERENCES doctors, ipc_bed varchar(10), ipd_admitted timestamp NOT NULL, ipd_discharged timestamp);

CREATE TABLE crm_groups (gr_code int PRIMARY KEY, grc_desc varchar(100) NOT NULL);
CREATE TABLE crm_subgroups (sg_code int PRIMARY KEY, sgc_desc varchar(100) NOT NULL, sgc_status char(1) NOT NULL DEFAULT 'Y',
    gr_code int NOT NULL REFERENCES crm_groups);
CREATE TABLE crm_nature_of_issue (pfop_slno int PRIMARY KEY, sg_code int NOT NULL REFERENCES crm_subgroups, pfc_option varchar(200) NOT NULL);
CREATE TABLE crm_agents (sg_code int REFERENCES crm_subgroups, us_code varchar(20) REFERENCES users, PRIMARY KEY (sg_code, us_code));
CREATE TABLE crm_request_types (cr_code int PRIMARY KEY, crc_desc varchar(100) NOT NULL);
CREATE TABLE crm_source_of_info (is_code int PRIMARY KEY, is_desc varchar(100) NOT NULL);
CREATE TABLE crm_priority (cp_code int PRIMARY KEY, cpc_priority varchar(50) NOT NULL);
CREATE TABLE crm_status (tsc_id int PRIMARY KEY, tsc_status varchar(50) NOT NULL);
CREATE TABLE crm_tickets (ct_slno int PRIMARY KEY, mh_code varchar(10), cp_code int, cr_code int, ctc_gender char(1),
    ctc_mobile varchar(25), ctc_name varchar(100), gr_code int, is_code int, pfop_slno int, sa_code int, sg_code int,
    tsc_cancel char(1), tsc_detail text, tsc_id int, tsc_subject varchar(500), us_code varchar(20), agent_us_code varchar(20),
    ctn_dayage int, ctn_monthage int, ctn_yearage int, do_code varchar(10), pt_no varchar(20), ctd_lastvisitdate timestamp,
    ctd_created timestamp NOT NULL DEFAULT now());
CREATE TABLE crm_ticket_attachments (ca_slno serial PRIMARY KEY, ct_slno int REFERENCES crm_tickets, cac_filename varchar(300) NOT NULL,
    cac_filetype varchar(10), cad_eddate timestamp NOT NULL DEFAULT now());
