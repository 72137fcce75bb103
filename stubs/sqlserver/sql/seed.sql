-- Seed rows of the SQL Server stand-in (small and made up): INSERT INTO ... VALUES ...
-- Run once at each start, after schema.sql.

-- Two investors. Their passwords are Ravi@2026 and Meena#77, stored as GetConvertedLogin turns them
-- (each character XOR 84 XOR 200).
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund) VALUES ('ravi.kumar', 'ÎýêõÜ®¬®ª', 'Ravi Kumar', 'ABCPK1234F', 'ravi.kumar@example.com', '9876500001', '');
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund) VALUES ('meena.iyer', 'Ñùùòý¿««', 'Meena Iyer', 'ABCPI5678K', 'meena.iyer@example.com', '9876500002', '117');
