-- A small data set for the New Ticket page. The FTP and web settings point at this machine.
INSERT INTO hospitals VALUES ('H1', 'City Hospital', true), ('H2', 'Lakeside Clinic', false);
INSERT INTO users VALUES ('U1', 'Asha Nair'), ('U2', 'Ravi Kumar'), ('U3', 'Lena Joseph');
INSERT INTO user_hospitals VALUES ('U1', 'H1'), ('U1', 'H2'), ('U2', 'H1');
INSERT INTO menus VALUES ('CRM_HIS_INFO', 'CM', 'E'), ('CRM_TICKETS', 'CM', 'E');
INSERT INTO user_menus VALUES ('U1', 'H1', 'CRM_HIS_INFO'), ('U1', 'H1', 'CRM_TICKETS'), ('U1', 'H2', 'CRM_TICKETS'),
    ('U2', 'H1', 'CRM_TICKETS');
INSERT INTO app_settings VALUES ('DocumentFileTypes', 'pdf,jpg,png,docx'), ('FtpImagePath', 'ftp://127.0.0.1:2121'),
    ('FtpUserName', 'crm'), ('FtpPassword', 'crm'), ('WebImagePath', 'http://127.0.0.1:8080/PatientFiles');
INSERT INTO scanned_file_stores VALUES (1, 'ftp://127.0.0.1:2121/', 'crm', 'crm', 'http://127.0.0.1:8080/PatientFiles/');
INSERT INTO salutations VALUES (1, 'Mr.'), (2, 'Mrs.'), (3, 'Ms.'), (4, 'Dr.');
INSERT INTO doctors VALUES ('D1', 'Meera Iyer', 'Cardiology', 'H1'), ('D2', 'John Mathew', 'General Medicine', 'H1'),
    ('D3', 'Sara Thomas', 'Orthopaedics', 'H2');
INSERT INTO patients VALUES ('P100', 'ANIL VARMA', 'M', 45, 3, 12, '9847000100', 1, NULL),
    ('P101', 'deepa menon', 'F', 32, 0, 0, '9847000101', 2, 1), ('P102', 'Kiran Das', 'M', 7, 0, 0, NULL, 1, NULL);
INSERT INTO visits (pt_no, mh_code, do_code, vsd_date) VALUES ('P100', 'H1', 'D1', '2026-09-02 10:00'),
    ('P100', 'H1', 'D2', '2026-10-15 11:30'), ('P100', 'H1', 'D1', '2026-11-20 09:15'), ('P100', 'H1', 'D2', '2026-12-01 16:45'),
    ('P101', 'H1', 'D1', '2026-11-05 12:00');
INSERT INTO consultations (pt_no, mh_code, do_code, cnd_date) VALUES ('P100', 'H1', 'D1', '2026-11-20 09:20'),
    ('P101', 'H1', 'D1', '2026-11-05 12:10');
INSERT INTO admissions VALUES ('IP1', 'P101', 'H1', 'D1', 'B-12', '2026-11-05 13:00', NULL);
INSERT INTO crm_groups VALUES (10, 'Cardiology'), (20, 'Billing'), (30, 'Front Office');
INSERT INTO crm_subgroups VALUES (1, 'Appointments', 'Y', 30), (2, 'Billing Queries', 'Y', 20), (3, 'Cardiac Care', 'Y', 10),
    (4, 'Old Complaints', 'N', 20);
INSERT INTO crm_nature_of_issue VALUES (1, 1, 'Appointment delayed'), (2, 1, 'Appointment cancelled'), (3, 2, 'Wrong bill'),
    (4, 2, 'Refund pending'), (5, 3, 'Follow-up care'), (6, 4, 'Archived issue');
INSERT INTO crm_agents VALUES (1, 'U2'), (2, 'U1'), (3, 'U3');
INSERT INTO crm_request_types VALUES (1, 'Complaint'), (2, 'Enquiry'), (3, 'Feedback');
INSERT INTO crm_source_of_info VALUES (1, 'Phone'), (2, 'Email'), (3, 'Walk-in');
INSERT INTO crm_priority VALUES (1, 'High'), (2, 'Medium'), (3, 'Low');
INSERT INTO crm_status VALUES (1, 'Open'), (2, 'In Progress'), (3, 'Closed');
