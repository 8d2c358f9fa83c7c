-- Patients and their admissions, with sample rows; the README's commands make CAS.db from it.
CREATE TABLE Patient (PtNo TEXT PRIMARY KEY, PtFullName TEXT, PtGender TEXT, PtDOB DATE, PtMobile TEXT, PtEmail TEXT, PtNationality TEXT);
CREATE TABLE Admission (IpNo TEXT PRIMARY KEY, PtNo TEXT REFERENCES Patient, AdmitDate DATETIME, DischargeDate DATETIME, DoCode TEXT);
INSERT INTO Patient VALUES
('P000001', 'Ahmed Ali Hassan', 'M', '1980-05-12', '91234567', 'ahmed.ali@example.com', 'Omani'),
('P000002', 'Fatima Ali Said', 'F', '1992-11-03', '92345678', 'fatima@example.com', 'Omani'),
('P000003', 'Sara Khan', 'F', '1975-01-20', '93456789', 'sara.khan@example.com', 'Indian'),
('P000004', 'Omar Ali Nasser', 'M', '2001-07-30', '94567890', 'omar@example.com', 'Omani');
INSERT INTO Admission VALUES
('IP000001', 'P000001', '2026-03-02 09:15:00', '2026-03-09 12:00:00', 'D010'),
('IP000002', 'P000002', '2026-06-14 18:40:00', '2026-06-20 10:00:00', 'D020'),
('IP000003', 'P000001', '2026-12-10 08:30:00', NULL, 'D030'),
('IP000004', 'P000004', '2026-12-12 14:05:00', NULL, 'D010');
