-- The tests' own rows: outlet T1 holds dated requisitions, T2 starts empty for the saves.
DELETE FROM store_requisition WHERE ouc_code IN ('T1', 'T2');
INSERT INTO outlet VALUES ('T1', 'HO01', 'test outlet one'), ('T2', 'HO01', 'test outlet two') ON CONFLICT DO NOTHING;
INSERT INTO store_requisition (sr_no, srd_date, st_code, src_hocode, ouc_code, src_request, us_code, srd_priority) VALUES
    (9001, current_date - 2, 'ST01', 'HO01', 'T1', 'High2', 'tst', 'High'),
    (9002, current_date, 'ST02', 'HO01', 'T1', 'Low0', 'tst', 'Low'),
    (9003, current_date - 7, 'ST01', 'HO01', 'T1', 'High7', 'tst', 'High'),
    (9004, current_date - 8, 'ST01', 'HO01', 'T1', 'Low8', 'tst', 'Low'),
    (9005, current_date - 20, 'ST01', 'HO01', 'T1', 'High20', 'tst', 'High'),
    (9006, current_date - 1, 'PH01', 'HO01', 'T1', 'Pharm1', 'tst', 'High');
