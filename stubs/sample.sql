-- Stand-in for the hospital's registration and user modules: a few sample users and patients
-- (made-up people) to sign in as and to open the patient messages screen for. Loaded on the
-- first start and by the tests.
INSERT INTO users (US_CODE, USC_NAME) VALUES
    ('U01', 'Asha Menon'),
    ('U02', 'Ravi Pillai');

INSERT INTO patients (PtNo, PtFullName, PtDob, PtGender, PtMobile, PtPhone, PtAddress1, PtAddress2, PtAddress3) VALUES
    ('P0001', 'John Mathew', current_date - interval '45 years 2 months', 'Male', '9800000001', '0484000001',
     '12 Park Road', 'Kadavanthra', 'Kochi'),
    ('P0002', 'Mary Thomas', current_date - interval '7 years', 'Female', NULL, NULL, NULL, NULL, NULL),
    ('P0003', 'Joseph Varghese', current_date - interval '60 years', 'Male', NULL, '0484000003', NULL, 'Vyttila', NULL);

-- P0003 was merged into P0001 at hospital H1.
INSERT INTO patient_blocks (PTC_PTNO, PTC_MHCODE, PTC_STOP, PTC_DESC, PTC_PTMERGE) VALUES
    ('P0003', 'H1', 'Y', 'Merged with P0001 <use P0001>', 'Y');
