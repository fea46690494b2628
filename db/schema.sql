-- Schema of the Discharge Entry screen. Dates the page shows come back as text in its
-- "dd/MM/yyyy hh:mm:ss tt" form; codes and serial numbers are text.

drop schema if exists public cascade;
create schema public;

create table hospital (mh_code text primary key, mhc_name text not null);
create table users (us_code text primary key, usc_name text not null, mh_code text references hospital);
create table userrights (
    us_code text references users, urc_module text, urc_menu text, mh_code text references hospital,
    urc_add char(1) not null default 'N', urc_delete char(1) not null default 'N',
    primary key (us_code, urc_module, urc_menu, mh_code));

-- IP parameters of each hospital.
create table ipparam (
    mh_code text primary key references hospital,
    ipc_deathdetls_discentry char(1) not null default 'N',
    ipn_days integer not null default 0,
    ipc_disbill char(1) not null default 'Y');

create table salutation (sa_code text primary key, sac_desc text);
create table occupation (oc_code text primary key, occ_desc text);
create table region (rg_code text primary key, rgc_desc text);
create table doctor (do_code text primary key, doc_name text);
create table roomcategory (rc_code text primary key, rcc_desc text);
create table nursestation (ns_code text primary key, nsc_desc text);
create table admitreason (rs_code text primary key, rsc_desc text);
create table bed (
    bd_code text primary key, bdc_no text, rc_code text references roomcategory, ns_code text references nursestation,
    bdc_status char(1) not null default 'V');  -- O occupied, V vacant

create table patient (
    pt_no text primary key, sa_code text references salutation, ptc_ptname text, ptc_loadd1 text, ptc_loadd2 text,
    ptc_loadd3 text, ptc_loadd4 text, rg_code text references region, ptc_lopin text, ptc_mobile text,
    ptc_nationality text, oc_code text references occupation, ptc_sex char(1), ptn_yearage integer,
    ptn_monthage integer, ptn_dayage integer, re_code text);

-- An admission is current while ipd_disc is null.
create table ipadmission (
    ip_no text primary key, pt_no text references patient, mh_code text references hospital, ipd_date timestamp not null,
    do_code text references doctor, bd_code text references bed, rc_code text references roomcategory,
    ns_code text references nursestation, rs_code text references admitreason,
    ipc_custapprovalno text, ipd_custapprovaldt timestamp,
    ipd_disc timestamp, ipc_status char(1), ipc_disdocode text, ipc_disus_code text, ipc_disreason text,
    ipc_disbillprocess_uscode text references users);

-- Room allocations of an admission; rmc_relesetype: null while occupied, T transferred, D discharged.
create table rmall (
    rm_slno text primary key, ip_no text references ipadmission, bd_code text references bed,
    rmd_occupdate timestamp not null, rmc_relesetype char(1), rmd_reldate timestamp);

create sequence deathregister_seq;
create table deathregister (
    dr_slno text primary key default 'DR' || nextval('deathregister_seq'), pt_no text references patient,
    ip_no text, sa_code text, ptc_ptname text, ptc_loadd1 text, ptc_loadd2 text, ptc_loadd3 text, ptc_loadd4 text,
    drc_addocode text, bd_code text, drc_sex char(1), ptn_yearage text, ptn_monthage text, ptn_dayage text,
    re_code text, drd_date timestamp, drd_admn timestamp, drd_death timestamp, drc_mhcode text, us_code text,
    drc_source text not null default 'IP');  -- OP when the death entry was started in OP

create table dischargebill (dmc_slno text primary key, ip_no text references ipadmission, dmc_cancel char(1) not null default 'N');

create table bedcleaning (req_no text primary key, ip_no text references ipadmission, req_status char(1));

-- OP requests of a patient not yet billed show a warning when the patient is loaded.
create table oprequest (opr_slno text primary key, pt_no text references patient, opc_billed char(1) not null default 'N');

create table applog (
    apn_slno bigserial primary key, apc_module text, apc_docno text, apc_type text, apc_before text,
    apc_action text, apc_after text, pt_no text, us_code text, apc_reason text, apc_mhcode text,
    apc_machine text, apc_osuser text, apc_modulefrom text, apd_date timestamp not null default now());

-- Requests raised during an admission.
create table outlet (ou_code text primary key, ouc_desc text, ouc_phname text);

-- Pharmacy requisitions (drc_type P, cancelled: drc_cancel C) and refunds (drc_type M, cancelled: Y).
create table drugreq (
    dr_slno text primary key, drc_type char(1) not null, ip_no text references ipadmission, drd_date timestamp not null,
    us_code text references users, ou_code text references outlet,
    drc_status char(1) not null default 'P',  -- P pending, C completed
    drc_cancel char(1), drc_cancelus_code text);  -- null while not cancelled
create table drugreqdet (dr_slno text references drugreq, bmc_slno text, medname text, drn_qty numeric);

-- Procedure requisitions, cancelled: prc_cancel C.
create table procreq (
    pr_slno text primary key, ip_no text references ipadmission, prd_date timestamp not null,
    us_code text references users, ou_code text references outlet,
    prc_status char(1) not null default 'P', prc_cancel char(1), prc_cancelus_code text);
create table procreqdet (pr_slno text references procreq, bmc_slno text, medname text, prn_qty numeric);

create table theatre (th_code text primary key, thc_desc text);
-- rq_status: R requested, A acknowledged, S scheduled, D done, C cancelled.
create table surgeryreq (
    sr_slno text primary key, ip_no text references ipadmission, rq_date timestamp not null, src_desc text,
    rq_surdate timestamp, do_code text references doctor, us_code text references users, ou_code text references outlet,
    src_priority char(1), rq_status char(1) not null default 'R', rqc_cancelus_code text,
    srd_date timestamp, srn_hours numeric);
create table theatrebooking (
    tb_slno text primary key, sr_slno text references surgeryreq, th_code text references theatre,
    tbd_date timestamp, bkd_date timestamp, tbd_enddate timestamp, do_code text references doctor,
    tb_cancel char(1) not null default 'N');

-- F and B kitchen orders; kotc_status P pending, C closed.
create table kot (kotno text primary key, ip_no text references ipadmission, kotdate timestamp not null, kotc_status char(1) not null default 'P');

-- Dates as the page shows and parses them: dd/MM/yyyy hh:mm:ss tt.
create function pagedate(timestamp) returns text language sql immutable as $$ select to_char($1, 'DD/MM/YYYY HH12:MI:SS AM') $$;
