CREATE TABLE IF NOT EXISTS HospitalSettings (
    Id INT PRIMARY KEY,
    HospitalDecimal INT NOT NULL
);
INSERT IGNORE INTO HospitalSettings (Id, HospitalDecimal) VALUES (1, 2);

CREATE TABLE IF NOT EXISTS OPInvoiceItems (
    Id INT AUTO_INCREMENT PRIMARY KEY,
    ModuleNo VARCHAR(50) NOT NULL,
    Module VARCHAR(10) NOT NULL,
    InvDate DATETIME NOT NULL,
    Cptcode VARCHAR(50),
    Itemdesc VARCHAR(500),
    InternalCode VARCHAR(50),
    Qty INT,
    Gross DECIMAL(18,3),
    Discount DECIMAL(18,3),
    Deduct DECIMAL(18,3),
    Copayper DECIMAL(18,3),
    Copayment DECIMAL(18,3),
    Ptpay DECIMAL(18,3),
    Claim DECIMAL(18,3),
    OPCEILING DECIMAL(18,3)
);

CREATE TABLE IF NOT EXISTS IPInvoiceItems (
    Id INT AUTO_INCREMENT PRIMARY KEY,
    ModuleNo VARCHAR(50) NOT NULL,
    InvDate DATETIME NOT NULL,
    Cptcode VARCHAR(50),
    Itemdesc VARCHAR(500),
    InternalCodeIP VARCHAR(50),
    Qty INT,
    Gross DECIMAL(18,3),
    Discount DECIMAL(18,3),
    Deduct DECIMAL(18,3),
    Copayper DECIMAL(18,3),
    Ptpay DECIMAL(18,3),
    Claim DECIMAL(18,3)
);
