-- The refund request page's database: what its queries read and what a saved request writes.
DROP TABLE IF EXISTS refund_request_dtl, refund_request, op_bill_detail, op_bill, op_consolidated,
    bill_detail, bill_master, advance, visit, admission, procedure, op_settings, hospital CASCADE;

CREATE TABLE hospital (
    mhc_code varchar(10) PRIMARY KEY,
    mhc_name varchar(100) NOT NULL,
    mhc_decimal varchar(2),
    mhc_refundautoapprove char(1) NOT NULL DEFAULT 'N',
    mhc_retassamebilltype char(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE op_settings (
    opc_visitbasedopcredit char(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE procedure (
    pd_code varchar(20) PRIMARY KEY,
    pdc_desc varchar(100) NOT NULL,
    pcc_type char(1)                                  -- L lab, R radiology
);

-- An admission is current until it has a discharge date; dmc_cacr is the payment type at discharge.
CREATE TABLE admission (
    ip_no varchar(20) PRIMARY KEY,
    pt_no varchar(20) NOT NULL,
    mh_code varchar(10) NOT NULL,
    adm_date timestamp NOT NULL,
    dis_date timestamp,
    dmc_cacr char(1)
);

CREATE TABLE visit (
    pt_no varchar(20) NOT NULL,
    mh_code varchar(10) NOT NULL,
    vsd_date date NOT NULL,
    vsd_billgenerated char(1) NOT NULL DEFAULT 'N'   -- OP credit: consolidated bill made
);

CREATE TABLE op_consolidated (
    opc_slno varchar(20) PRIMARY KEY,
    pt_no varchar(20) NOT NULL,
    mh_code varchar(10) NOT NULL,
    opc_date timestamp NOT NULL,
    opc_cacr char(1) NOT NULL
);

-- In-patient bills and their items.
CREATE TABLE bill_master (
    bmc_slno varchar(20) PRIMARY KEY,
    bm_no varchar(20) NOT NULL,
    mh_code varchar(10) NOT NULL,
    ou_code varchar(10) NOT NULL,
    pt_no varchar(20) NOT NULL,
    ip_no varchar(20),
    bmd_date timestamp NOT NULL,
    bmc_cacr char(1) NOT NULL,
    bmn_netamt numeric(12,2) NOT NULL,
    bmn_outcoll numeric(12,2) NOT NULL DEFAULT 0     -- collected so far
);

CREATE TABLE bill_detail (
    bmc_slno varchar(20) NOT NULL REFERENCES bill_master,
    bmc_cnt varchar(3) NOT NULL,
    pd_code varchar(20) NOT NULL REFERENCES procedure,
    pdn_qty numeric(10,2) NOT NULL,
    pdn_rate numeric(12,2) NOT NULL,
    bmn_disper numeric(5,2) NOT NULL DEFAULT 0,
    bmn_disamt numeric(12,2) NOT NULL DEFAULT 0,
    bmn_netamt numeric(12,2) NOT NULL,
    bmc_scoll char(1),                                -- lab sample collected
    bdc_sampleaccepted char(1) NOT NULL DEFAULT 'N',  -- lab sample accepted
    bdc_resultentered char(1) NOT NULL DEFAULT 'N',   -- lab or radiology result entered
    bdc_radaccepted char(1),                          -- radiology accepted
    bmc_approvalreq char(1) NOT NULL DEFAULT 'N',
    bdn_refundamt numeric(12,2) NOT NULL DEFAULT 0,   -- refunded on the item
    PRIMARY KEY (bmc_slno, bmc_cnt)
);

-- Out-patient bills and their items; opc_slno is the OP consolidated bill that holds the item.
CREATE TABLE op_bill (
    bmc_slno varchar(20) PRIMARY KEY,
    bm_no varchar(20) NOT NULL,
    mh_code varchar(10) NOT NULL,
    pt_no varchar(20) NOT NULL,
    bmd_date timestamp NOT NULL,
    rpc_cacr char(1) NOT NULL,
    rpn_netamt numeric(12,2) NOT NULL,
    rpn_outcoll numeric(12,2) NOT NULL DEFAULT 0
);

CREATE TABLE op_bill_detail (
    bmc_slno varchar(20) NOT NULL REFERENCES op_bill,
    bmc_cnt varchar(3) NOT NULL,
    pd_code varchar(20) NOT NULL REFERENCES procedure,
    pdn_qty numeric(10,2) NOT NULL,
    pdn_rate numeric(12,2) NOT NULL,
    bmn_disper numeric(5,2) NOT NULL DEFAULT 0,
    bmn_disamt numeric(12,2) NOT NULL DEFAULT 0,
    bmn_netamt numeric(12,2) NOT NULL,
    rpn_refundamt numeric(12,2) NOT NULL DEFAULT 0,
    opc_slno varchar(20) REFERENCES op_consolidated,
    PRIMARY KEY (bmc_slno, bmc_cnt)
);

-- Advance receipts (ADV, and IPA for in-patients): refunded, and settled against bills.
CREATE TABLE advance (
    bmc_slno varchar(20) PRIMARY KEY,
    bm_no varchar(20) NOT NULL,
    mh_code varchar(10) NOT NULL,
    pt_no varchar(20) NOT NULL,
    ip_no varchar(20),
    adv_date timestamp NOT NULL,
    adn_amount numeric(12,2) NOT NULL,
    adn_refundamt numeric(12,2) NOT NULL DEFAULT 0,
    adn_settled numeric(12,2) NOT NULL DEFAULT 0
);

CREATE TABLE refund_request (
    rrc_slno serial PRIMARY KEY,
    ou_code varchar(10),
    rfd_date timestamp NOT NULL,
    rfc_type varchar(3) NOT NULL,
    pt_no varchar(20),
    ip_no varchar(20),
    us_code varchar(20) NOT NULL,
    rfc_cancel char(1) NOT NULL DEFAULT 'N',
    mh_code varchar(10) NOT NULL,
    rf_module_no varchar(20) NOT NULL,
    remark varchar(200),
    cacr char(1),
    approved char(1)
);

CREATE TABLE refund_request_dtl (
    rrc_slno integer NOT NULL REFERENCES refund_request,
    rf_module_slno varchar(20) NOT NULL,
    rf_module_cnt varchar(3) NOT NULL,
    pd_code varchar(20) NOT NULL,
    mh_code varchar(10) NOT NULL,
    us_code varchar(20) NOT NULL,
    bmc_slno varchar(20) NOT NULL,
    rfn_qty numeric(10,2) NOT NULL,
    rfn_rate numeric(12,2) NOT NULL,
    rfc_cancel char(1) NOT NULL DEFAULT 'N'
);
