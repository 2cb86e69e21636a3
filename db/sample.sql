-- A small data set for the refund request page: one hospital, two IP bills, one OP bill, one advance.
INSERT INTO hospital VALUES ('H01', 'City Hospital', '2', 'N', 'Y');
INSERT INTO op_settings VALUES ('N');

INSERT INTO procedure VALUES
    ('CBC', 'Complete Blood Count', 'L'),
    ('XRAY', 'X-Ray Chest', 'R'),
    ('NURS', 'Nursing Charge', NULL),
    ('CONS', 'Consultation', NULL),
    ('ECG', 'ECG', NULL);

-- PT100 is in the ward now; PT200 was discharged on credit.
INSERT INTO admission VALUES
    ('IP100', 'PT100', 'H01', '2026-12-08 10:00', NULL, NULL),
    ('IP090', 'PT200', 'H01', '2026-11-20 09:00', '2026-11-25 12:00', 'R');

INSERT INTO visit VALUES ('PT300', 'H01', '2026-12-12', 'N');

-- A cash IP bill: a lab item whose sample is accepted, a radiology item half refunded,
-- a nursing item with one of its three units already requested.
INSERT INTO bill_master VALUES ('IP1001', 'BL/1001', 'H01', 'OU1', 'PT100', 'IP100', '2026-12-10 11:00', 'C', 1320, 1320);
INSERT INTO bill_detail (bmc_slno, bmc_cnt, pd_code, pdn_qty, pdn_rate, bmn_disper, bmn_disamt, bmn_netamt,
        bmc_scoll, bdc_sampleaccepted, bdc_resultentered, bdc_radaccepted, bdn_refundamt) VALUES
    ('IP1001', '001', 'CBC', 1, 250, 0, 0, 250, 'Y', 'Y', 'N', NULL, 0),
    ('IP1001', '002', 'XRAY', 2, 400, 0, 0, 800, NULL, 'N', 'N', 'N', 400),
    ('IP1001', '003', 'NURS', 3, 100, 10, 30, 270, NULL, 'N', 'N', NULL, 0);
INSERT INTO refund_request (ou_code, rfd_date, rfc_type, pt_no, ip_no, us_code, mh_code, rf_module_no, remark, cacr, approved)
    VALUES ('OU1', '2026-12-11 09:30', 'BIL', 'PT100', 'IP100', 'U01', 'H01', 'IP1001', 'One unit not given', 'C', 'N');
INSERT INTO refund_request_dtl VALUES (currval('refund_request_rrc_slno_seq'), 'IP1001', '003', 'NURS', 'H01', 'U01', 'IP1001', 1, 100, 'N');

-- A credit IP bill of the discharged patient, not yet collected.
INSERT INTO bill_master VALUES ('IP1002', 'BL/1002', 'H01', 'OU1', 'PT200', 'IP090', '2026-11-24 16:00', 'R', 500, 0);
INSERT INTO bill_detail (bmc_slno, bmc_cnt, pd_code, pdn_qty, pdn_rate, bmn_netamt) VALUES
    ('IP1002', '001', 'CONS', 1, 500, 500);

-- A cash OP bill with two items, the consultation partly refunded.
INSERT INTO op_bill VALUES ('OP5001', 'OP/5001', 'H01', 'PT300', '2026-12-12 10:15', 'C', 350, 350);
INSERT INTO op_bill_detail (bmc_slno, bmc_cnt, pd_code, pdn_qty, pdn_rate, bmn_netamt, rpn_refundamt) VALUES
    ('OP5001', '001', 'ECG', 1, 150, 150, 0),
    ('OP5001', '002', 'CONS', 1, 200, 200, 50);

-- An advance of 1000, 300 of it settled against a bill.
INSERT INTO advance VALUES ('AD7001', 'AD/7001', 'H01', 'PT100', 'IP100', '2026-12-08 10:30', 1000, 0, 300);
