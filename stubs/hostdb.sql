-- The host practice-management program's database (YPHMHCD.MDB), as a SQLite file for the
-- Access stand-in driver (accessodbc.c): only the tables and columns the add-on reads and
-- writes, with a small demo data set. Make it with:
--   sqlite3 <folder>/YPHMHCD.MDB < stubs/hostdb.sql
-- The add-on's own tables (Net...) are created by the add-on on its first start.
-- Dates are text 'YYYY-MM-DD HH:MM:SS.fff' in DATETIME columns (read as SQL_TIMESTAMP); times
-- of day sit on 1899-12-30 as in Access. Demo dates are relative to the day the file is made.
-- Money is NUMERIC (read as Double); Access AutoNumber keys are INTEGER PRIMARY KEY AUTOINCREMENT.
-- SS holds the host's scrambled form (ucSeltaNia DecryptSSN): 'EFGHIABCD' reads 123456789.

CREATE TABLE People (ID INTEGER PRIMARY KEY AUTOINCREMENT, FirstName VARCHAR(50),
  MiddleName VARCHAR(50), LastName VARCHAR(50), Address VARCHAR(100), Address2 VARCHAR(100),
  City VARCHAR(50), State VARCHAR(20), ZipCode VARCHAR(20), Gender VARCHAR(10),
  BirthPlace VARCHAR(100), Phone VARCHAR(30), Cell VARCHAR(30), AltPhoneType VARCHAR(20),
  BirthDate DATETIME, SS VARCHAR(20), Active SMALLINT);
CREATE TABLE CareProvider (ID INTEGER PRIMARY KEY AUTOINCREMENT, CareProviderID VARCHAR(50) UNIQUE,
  FirstName VARCHAR(50), MiddleName VARCHAR(50), LastName VARCHAR(50), Active SMALLINT,
  Address VARCHAR(100), City VARCHAR(50), State VARCHAR(20), Zip VARCHAR(20), Attributes MEMO);
CREATE TABLE Activity (ID INTEGER PRIMARY KEY AUTOINCREMENT, ActivityID VARCHAR(50) UNIQUE,
  Description VARCHAR(100), Active SMALLINT);
CREATE TABLE ActivityLog (GUID VARCHAR(38) PRIMARY KEY, CRWGUID VARCHAR(40), PeopleID INTEGER,
  CareProviderID VARCHAR(50), ActivityID VARCHAR(50), ActivityDate DATETIME,
  ActivityStarted DATETIME, ActivityEnded DATETIME, Units INTEGER, Rate INTEGER, Minutes INTEGER,
  ItemCount NUMERIC, Price NUMERIC, Fee NUMERIC, Balance NUMERIC, InvoiceDate DATETIME,
  Note MEMO, InternalNote MEMO, HasExternalNote SMALLINT, HasInternalNote SMALLINT,
  NonBillable SMALLINT, OverrideRP SMALLINT, ImportBatchKey VARCHAR(50), UserID VARCHAR(50),
  DateEntered DATETIME, Active SMALLINT);
CREATE TABLE Payment (GUID VARCHAR(38) PRIMARY KEY, ActivityLogGUID VARCHAR(38), PeopleID INTEGER,
  PaymentDate DATETIME, Payment NUMERIC, WriteOff NUMERIC, Active SMALLINT);
-- PriceType: 0 standard (Units of Rate minutes at Price, or HourlyPrice), 1 flat, 2 per item.
CREATE TABLE Pricing (GUID VARCHAR(38) PRIMARY KEY, PricingSchedule VARCHAR(50),
  PeopleID INTEGER DEFAULT 0, ActivityID VARCHAR(50), ProviderID VARCHAR(50), DaysOfWeek VARCHAR(20),
  StartTime DATETIME, EndTime DATETIME, PriceType SMALLINT, Rate INTEGER, Price NUMERIC,
  HourlyPrice NUMERIC, FlatRate NUMERIC, PerItem NUMERIC, Active SMALLINT);
CREATE TABLE CaseBillingOther (ID INTEGER PRIMARY KEY AUTOINCREMENT, PeopleID INTEGER,
  PricingSchedule VARCHAR(50));
CREATE TABLE CaseClientContact (ID INTEGER PRIMARY KEY AUTOINCREMENT, PeopleID INTEGER,
  Category VARCHAR(50), [Type] VARCHAR(50), Name VARCHAR(100), Address VARCHAR(100),
  City VARCHAR(50), State VARCHAR(20), Zip VARCHAR(20), Email VARCHAR(100), Home VARCHAR(30),
  Office VARCHAR(30), Cellular VARCHAR(30), Fax VARCHAR(30), BirthDate DATETIME, Active SMALLINT);
CREATE TABLE CodeTable (ID INTEGER PRIMARY KEY AUTOINCREMENT, SystemType VARCHAR(50),
  Code VARCHAR(50), Description VARCHAR(100), Active SMALLINT);
CREATE TABLE RespParty (ID INTEGER PRIMARY KEY AUTOINCREMENT, RespPartyID VARCHAR(50),
  RespPartyType VARCHAR(50), Company VARCHAR(100), FirstName VARCHAR(50), LastName VARCHAR(50),
  Address VARCHAR(100), Address2 VARCHAR(100), City VARCHAR(50), State VARCHAR(20),
  ZipCode VARCHAR(20), Email VARCHAR(100), Phone VARCHAR(30), Fax VARCHAR(30), Office VARCHAR(30),
  Cell VARCHAR(30), BirthDate DATETIME, SS VARCHAR(20), Active SMALLINT);
CREATE TABLE GeneralContact (ID INTEGER PRIMARY KEY AUTOINCREMENT, GeneralContactID VARCHAR(50),
  Category VARCHAR(50), GeneralContactType VARCHAR(50), Company VARCHAR(100),
  FirstName VARCHAR(50), LastName VARCHAR(50), Address VARCHAR(100), Address2 VARCHAR(100),
  City VARCHAR(50), State VARCHAR(20), ZipCode VARCHAR(20), Email VARCHAR(100), Phone VARCHAR(30),
  PhoneExt VARCHAR(10), Fax VARCHAR(30), Pager VARCHAR(30), OtherExt VARCHAR(10), Cell VARCHAR(30),
  Active SMALLINT);
CREATE TABLE Preference (ID INTEGER PRIMARY KEY AUTOINCREMENT, SettingName VARCHAR(100),
  SettingValue VARCHAR(255));
CREATE TABLE AddOn (ID INTEGER PRIMARY KEY AUTOINCREMENT, AddOnType VARCHAR(50),
  LicenseDate DATETIME, UserCount INTEGER, TrialEndDate DATETIME, ActivationCode VARCHAR(50));
CREATE TABLE AuditLog (GUID VARCHAR(38) PRIMARY KEY, OwnerGUID VARCHAR(38), [Table] VARCHAR(50),
  Field VARCHAR(50), FieldType INTEGER, Action VARCHAR(50), OriginalValue VARCHAR(255),
  NewValue VARCHAR(255), Note VARCHAR(255), OriginalNote MEMO, NewNote MEMO,
  EnteredUserID VARCHAR(50), DateEntered DATETIME, CRWGUID VARCHAR(40), CRWOwnerGUID VARCHAR(40));

-- Demo data.
INSERT INTO Preference (SettingName, SettingValue) VALUES ('Pricing Type', '0');

INSERT INTO People (FirstName, MiddleName, LastName, Address, City, State, ZipCode, Gender,
  BirthPlace, Phone, Cell, AltPhoneType, BirthDate, SS, Active) VALUES
 ('Ann', 'M', 'Smith', '12 Oak St', 'Springfield', 'IL', '62701', 'F', 'ann.smith@example.com',
  '217-555-0101', '217-555-0111', 'Cell', '1980-04-12 00:00:00.000', 'EFGHIABCD', 1),
 ('Bob', NULL, 'Jones', '40 Elm Ave', 'Springfield', 'IL', '62702', 'M', NULL,
  '217-555-0102', NULL, NULL, '1975-09-30 00:00:00.000', '', 1),
 ('Carla', 'J', 'Diaz', '7 Pine Rd', 'Shelbyville', 'IL', '62565', 'F', 'carla.diaz@example.com',
  '217-555-0103', '217-555-0113', 'Work', '1992-01-05 00:00:00.000', NULL, 1),
 ('Dan', NULL, 'Old', '1 Gone Ln', 'Springfield', 'IL', '62703', 'M', 'dan.old@example.com',
  '217-555-0104', NULL, NULL, '1960-06-01 00:00:00.000', NULL, 0);

INSERT INTO CareProvider (CareProviderID, FirstName, MiddleName, LastName, Active) VALUES
 ('DRLEE', 'Lena', NULL, 'Lee', 1), ('DRPARK', 'Sam', 'T', 'Park', 1), ('DRGONE', 'Ray', NULL, 'Gone', 0);

INSERT INTO Activity (ActivityID, Description, Active) VALUES
 ('90791', 'Intake assessment', 1), ('90834', 'Psychotherapy 45 min', 1),
 ('90837', 'Psychotherapy 60 min', 1), ('MILEAGE', 'Travel mileage', 1), ('OLD', 'Retired code', 0);

-- Prices: defaults by activity, a catch-all, a provider's own, a weekday evening price, a
-- client's own, and the 'Sliding' schedule used by Bob Jones (CaseBillingOther).
INSERT INTO Pricing (GUID, PricingSchedule, PeopleID, ActivityID, ProviderID, DaysOfWeek,
  StartTime, EndTime, PriceType, Rate, Price, HourlyPrice, FlatRate, PerItem, Active) VALUES
 ('0b0c2f4a-1d7e-4c55-9a01-000000000001', NULL, 0, NULL, NULL, NULL, NULL, NULL, 0, 15, 30, 120, 0, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000002', NULL, 0, '90791', NULL, NULL, NULL, NULL, 1, 0, 0, 0, 200, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000003', NULL, 0, '90834', NULL, NULL, NULL, NULL, 0, 15, 35, 140, 0, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000004', NULL, 0, '90837', NULL, NULL, NULL, NULL, 0, 15, 40, 160, 0, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000005', NULL, 0, 'MILEAGE', NULL, NULL, NULL, NULL, 2, 0, 0, 0, 0, 0.58, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000006', NULL, 0, '90834', 'DRPARK', NULL, NULL, NULL, 0, 15, 38, 152, 0, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000007', NULL, 0, '90834', NULL, '23456',
  '1899-12-30 17:00:00.000', '1899-12-30 21:00:00.000', 0, 15, 45, 180, 0, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000008', NULL, 3, '90834', NULL, NULL, NULL, NULL, 0, 15, 25, 100, 0, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000009', 'Sliding', 0, '90834', NULL, NULL, NULL, NULL, 0, 15, 20, 80, 0, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000010', 'Sliding', 0, NULL, NULL, NULL, NULL, NULL, 1, 0, 0, 0, 50, 0, 1),
 ('0b0c2f4a-1d7e-4c55-9a01-000000000011', NULL, 0, 'OLD', NULL, NULL, NULL, NULL, 1, 0, 0, 0, 99, 0, 0);
INSERT INTO CaseBillingOther (PeopleID, PricingSchedule) VALUES (2, 'Sliding'), (1, NULL);

-- Code tables: general-contact categories (their ...Type codes) and responsible-party types.
INSERT INTO CodeTable (SystemType, Code, Description, Active) VALUES
 ('GeneralContactType', 'VENDOR', 'Vendor', 1), ('GeneralContactType', 'OTHER', 'Other', 1),
 ('EmployerType', 'COMPANY', 'Company', 1), ('HospitalType', 'ACUTE', 'Acute care', 1),
 ('InsuranceType', 'HMO', 'HMO', 1), ('InsuranceType', 'PPO', 'PPO', 1),
 ('SpecialtyType', 'PSYCHIATRY', 'Psychiatry', 1), ('SpecialtyType', 'FAMILY', 'Family medicine', 1),
 ('PharmacyType', 'RETAIL', 'Retail', 1), ('ReferralType', 'SELF', 'Self', 1),
 ('ReferralType', 'DOCTOR', 'Doctor', 1), ('AttorneyType', 'FAMILY LAW', 'Family law', 1),
 ('FacilityType', 'CLINIC', 'Clinic', 1), ('GeneralContactType', 'RETIRED', 'Retired', 0),
 ('RespPartyType', 'PARENT', 'Parent', 1), ('RespPartyType', 'GUARDIAN', 'Guardian', 1),
 ('RespPartyType', 'SPOUSE', 'Spouse', 1), ('RespPartyType', 'EMPLOYER', 'Employer', 0);

INSERT INTO GeneralContact (GeneralContactID, Category, GeneralContactType, Company, FirstName,
  LastName, Address, City, State, ZipCode, Email, Phone, PhoneExt, Fax, Pager, OtherExt, Cell, Active) VALUES
 ('GC001', 'INSURANCE', 'HMO', 'Prairie Health Plan', 'Mia', 'Cole', '100 Main St', 'Springfield',
  'IL', '62701', 'claims@prairie.example.com', '217-555-0200', '12', '217-555-0201', NULL, NULL, NULL, 1),
 ('GC002', 'PHYSICIAN', 'PSYCHIATRY', 'Springfield Clinic', 'Omar', 'Hart', '5 Clinic Way',
  'Springfield', 'IL', '62704', NULL, '217-555-0210', NULL, NULL, '217-555-0219', '3', '217-555-0218', 1),
 ('GC003', 'PHARMACY', 'RETAIL', 'Corner Drugs', NULL, NULL, '9 Market St', 'Shelbyville', 'IL',
  '62565', 'rx@corner.example.com', '217-555-0220', NULL, NULL, NULL, NULL, NULL, 1),
 ('GC004', 'GENERAL', 'OTHER', 'Closed Office', 'Al', 'Past', NULL, 'Springfield', 'IL', '62701',
  NULL, NULL, NULL, NULL, NULL, NULL, NULL, 0);

INSERT INTO RespParty (RespPartyID, RespPartyType, Company, FirstName, LastName, Address, City,
  State, ZipCode, Email, Phone, Fax, Office, Cell, BirthDate, SS, Active) VALUES
 ('RP001', 'PARENT', NULL, 'Rita', 'Jones', '40 Elm Ave', 'Springfield', 'IL', '62702',
  'rita.jones@example.com', '217-555-0300', NULL, '217-555-0301', '217-555-0302',
  '1950-03-03 00:00:00.000', 'EFGHIABCD', 1),
 ('RP002', 'GUARDIAN', 'Family Services', 'Tom', 'Reed', '2 Court Sq', 'Springfield', 'IL', '62701',
  NULL, '217-555-0310', '217-555-0311', NULL, NULL, NULL, '', 1),
 ('RP003', 'SPOUSE', NULL, 'Eve', 'Old', '1 Gone Ln', 'Springfield', 'IL', '62703', NULL, NULL, NULL,
  NULL, NULL, NULL, NULL, 0);

INSERT INTO CaseClientContact (PeopleID, Category, [Type], Name, Address, City, State, Zip, Email,
  Home, Office, Cellular, Fax, BirthDate, Active) VALUES
 (1, 'EMERGENCY', 'SPOUSE', 'John Smith', '12 Oak St', 'Springfield', 'IL', '62701',
  'john.smith@example.com', '217-555-0121', NULL, '217-555-0122', NULL, '1978-02-02 00:00:00.000', 1),
 (2, 'FAMILY', 'PARENT', 'Rita Jones', '40 Elm Ave', 'Springfield', 'IL', '62702', NULL,
  '217-555-0300', '217-555-0301', NULL, NULL, NULL, 1),
 (4, 'EMERGENCY', 'SIBLING', 'Nora Old', NULL, 'Springfield', 'IL', '62703', NULL, NULL, NULL, NULL,
  NULL, NULL, 0);

-- Activity log: fees, balances, invoice dates (days ago) and payments; one row not invoiced.
CREATE TEMP TABLE d (n INTEGER, p INTEGER, cp TEXT, a TEXT, ago INTEGER, mins INTEGER, fee NUMERIC,
  paid NUMERIC, wo NUMERIC, inv INTEGER, act INTEGER);
INSERT INTO d VALUES
 (1, 1, 'DRLEE', '90791', 150, 60, 200, 200, 0, 148, 1),
 (2, 1, 'DRLEE', '90834', 100, 45, 105, 50, 0, 98, 1),
 (3, 1, 'DRLEE', '90834', 40, 45, 105, 0, 0, 38, 1),
 (4, 2, 'DRPARK', '90834', 75, 45, 60, 20, 10, 70, 1),
 (5, 2, 'DRPARK', '90837', 10, 60, 80, 0, 0, 8, 1),
 (6, 3, 'DRLEE', '90837', 20, 60, 160, 100, 0, 18, 1),
 (7, 3, 'DRPARK', 'MILEAGE', 5, 0, 11.6, 0, 0, NULL, 1),
 (8, 4, 'DRGONE', '90834', 200, 45, 105, 0, 0, 195, 1),
 (9, 2, 'DRLEE', '90834', 3, 45, 105, 0, 0, NULL, 0);
INSERT INTO ActivityLog (GUID, CRWGUID, PeopleID, CareProviderID, ActivityID, ActivityDate,
  ActivityStarted, ActivityEnded, Units, Rate, Minutes, ItemCount, Price, Fee, Balance, InvoiceDate,
  Note, InternalNote, HasExternalNote, HasInternalNote, NonBillable, OverrideRP, ImportBatchKey,
  UserID, DateEntered, Active)
SELECT printf('6f1d2c3b-0a4e-4b8f-9c21-%012d', n), printf('{6f1d2c3b-0a4e-4b8f-9c21-%012d}', n), p,
  cp, a, strftime('%Y-%m-%d 00:00:00.000', 'now', 'localtime', -ago || ' days'),
  '1899-12-30 10:00:00.000', strftime('1899-12-30 %H:%M:00.000', '10:00', mins || ' minutes'),
  CASE WHEN mins > 0 THEN mins / 15 ELSE 0 END, CASE WHEN mins > 0 THEN 15 ELSE 0 END, mins,
  CASE WHEN mins = 0 THEN 20 ELSE 0 END, CASE WHEN mins > 0 THEN fee * 15 / mins ELSE 0.58 END,
  fee, fee - paid - wo,
  CASE WHEN inv IS NULL THEN NULL ELSE strftime('%Y-%m-%d 00:00:00.000', 'now', 'localtime', -inv || ' days') END,
  'Session note ' || n, NULL, 1, 0, 0, 0, NULL, 'ADMIN',
  strftime('%Y-%m-%d 09:00:00.000', 'now', 'localtime', -ago || ' days'), act
FROM d;
INSERT INTO Payment (GUID, ActivityLogGUID, PeopleID, PaymentDate, Payment, WriteOff, Active)
SELECT printf('7a2e3d4c-1b5f-4c90-8d32-%012d', n), printf('6f1d2c3b-0a4e-4b8f-9c21-%012d', n), p,
  strftime('%Y-%m-%d 00:00:00.000', 'now', 'localtime', -(inv - 5) || ' days'), paid, wo, 1
FROM d WHERE paid > 0 OR wo > 0;
DROP TABLE d;
