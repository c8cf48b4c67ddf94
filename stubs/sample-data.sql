-- Stand-in: sample data for what the rest of the hospital system would have created (users and
-- their rights, doctors, patients, visits, bills and receipts). Dates are relative to today.

INSERT INTO hospital (ho_code, ho_name, ho_decimal) VALUES ('H02', 'Town Clinic', 2);

INSERT INTO users (us_code, usc_name, ho_code) VALUES
    ('U001', 'Anna Closer', 'H01'),     -- holds ALLOW_VISIT_CLOSE
    ('U002', 'Ben Frontdesk', 'H01'),   -- does not
    ('U003', 'Cara Town', 'H02');

INSERT INTO user_menu (us_code, ho_code, cmenu_uniqueid) VALUES
    ('U001', 'H01', 'ALLOW_VISIT_CLOSE'),
    ('U003', 'H02', 'ALLOW_VISIT_CLOSE');

INSERT INTO doctor (do_code, do_name) VALUES
    ('D01', 'Dr. Sam Ray'),
    ('D02', 'Dr. Lina Moss');

INSERT INTO patient (pt_no, sac_alias, ptc_ptname) VALUES
    ('PT00000101', 'Mr.', 'John Carter'),
    ('PT00000102', 'Mrs.', 'Mary Lane'),
    ('PT00000103', 'Ms', 'Nora Quinn'),
    ('PT00000104', 'Mr', 'Omar Haddad'),
    ('PT00000105', 'Mrs.', 'Pia Strand');

INSERT INTO op_visit (vsc_slno, us_code, vsc_closed) VALUES
    ('V0001', 'U001', 'N'),
    ('V0002', 'U002', 'N'),
    ('V0003', 'U001', 'N'),
    ('V0004', 'U002', 'N'),
    ('V0005', 'U001', 'N'),
    ('V0006', 'U001', 'Y'),
    ('V0007', 'U001', 'N'),
    ('V0101', 'U003', 'N');

INSERT INTO op_visit_detail (vsd_slno, vsc_slno, vsc_mhcode, pt_no, do_code, vsd_date,
                             vsd_closereason, vsd_closeremarks, vsd_closeprepuser, vsd_closeprepdate) VALUES
    ('VD0001', 'V0001', 'H01', 'PT00000101', 'D01', current_date + time '09:15', NULL, NULL, NULL, NULL),
    ('VD0002', 'V0002', 'H01', 'PT00000102', 'D02', current_date + time '10:00', NULL, NULL, NULL, NULL),
    ('VD0003', 'V0003', 'H01', 'PT00000103', 'D01', current_date + time '11:30', NULL, NULL, NULL, NULL),
    ('VD0004', 'V0004', 'H01', 'PT00000101', 'D02', current_date - 1 + time '14:45',
     'R02', 'Patient left before consultation', 'U002', current_date - 1 + time '17:00'),
    ('VD0005', 'V0005', 'H01', 'PT00000104', 'D01', current_date - 3 + time '08:40', NULL, NULL, NULL, NULL),
    ('VD0006', 'V0006', 'H01', 'PT00000102', 'D01', current_date + time '08:00', NULL, NULL, NULL, NULL),
    ('VD0007', 'V0007', 'H01', 'PT00000104', 'D02', current_date + time '12:15', NULL, NULL, NULL, NULL),
    ('VD0101', 'V0101', 'H02', 'PT00000105', 'D01', current_date + time '09:00', NULL, NULL, NULL, NULL);

-- rpc_slno set: collected (a receipt); NULL: not yet collected.
INSERT INTO op_bill (rp_no, vsc_slno, pt_no, do_code, rp_type, rpd_date, counter, netamt, insured, us_code, rpc_slno) VALUES
    ('B0001', 'V0001', 'PT00000101', 'D01', 'Consultation', current_date + time '09:20', 'C1', 150.000, 'N', 'U002', 'RC0001'),
    ('B0002', 'V0001', 'PT00000101', 'D01', 'Laboratory', current_date + time '09:40', 'C2', 420.500, 'Y', 'U002', 'RC0002'),
    ('B0003', 'V0002', 'PT00000102', 'D02', 'Consultation', current_date + time '10:05', 'C1', 150.000, 'N', 'U002', NULL),
    ('B0004', 'V0002', 'PT00000102', 'D02', 'Pharmacy', current_date + time '10:30', 'C3', 1235.250, 'Y', 'U001', NULL),
    ('B0005', 'V0005', 'PT00000104', 'D01', 'Radiology', current_date - 3 + time '09:00', 'C2', 800.000, 'N', 'U001', NULL),
    ('B0006', 'V0005', 'PT00000104', 'D01', 'Consultation', current_date - 3 + time '08:45', 'C1', 150.000, 'N', 'U001', 'RC0003');
