-- Seed rows of the SQL Server stand-in (small and made up): INSERT INTO ... VALUES ...
-- Run once at each start, after schema.sql.

-- Two investors. Their passwords are Ravi@2026 and Meena#77, stored as GetConvertedLogin turns them
-- (each character XOR 84 XOR 200).
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund) VALUES ('ravi.kumar', 'ÎýêõÜ®¬®ª', 'Ravi Kumar', 'ABCPK1234F', 'ravi.kumar@example.com', '9876500001', '');
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund) VALUES ('meena.iyer', 'Ñùùòý¿««', 'Meena Iyer', 'ABCPI5678K', 'meena.iyer@example.com', '9876500002', '117');

-- Their online PINs, and the PDF password of the PIN letter (the PAN), stored converted as above.
UPDATE inv_users SET OnlinePIN = '4821', PdfPwd = 'ÝÞßÌ×­®¯¨Ú', Refno = 'PIN0001' WHERE UserID = 'ravi.kumar';
UPDATE inv_users SET OnlinePIN = '7305', PdfPwd = 'ÝÞßÌÕ©ª«¤×', Refno = 'PIN0002' WHERE UserID = 'meena.iyer';

INSERT INTO custom_funds (CustomFund, FundDesc) VALUES ('117', 'Taltevia Asset Mutual Fund');
