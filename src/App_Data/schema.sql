-- MariaDB schema of the Receive from PO page (utf8mb4).
-- Table and column names that the page's own SQL uses keep the page's spelling.

CREATE TABLE productlevel (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  ProductLevelName VARCHAR(100) NOT NULL,
  VATPercent DECIMAL(5,2) NOT NULL DEFAULT 0
);

CREATE TABLE staffrole (
  StaffRoleID INT NOT NULL PRIMARY KEY,
  StaffRoleName VARCHAR(100) NOT NULL,
  CanReceivePO TINYINT NOT NULL DEFAULT 0
);

CREATE TABLE staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffRoleID INT NOT NULL,
  StaffFirstName VARCHAR(100) NOT NULL DEFAULT '',
  StaffLastName VARCHAR(100) NOT NULL DEFAULT ''
);

-- Inventories that a staff role may use for a document type.
CREATE TABLE staffroleinventory (
  StaffRoleID INT NOT NULL,
  DocumentTypeID INT NOT NULL,
  ProductLevelID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, DocumentTypeID, ProductLevelID)
);

-- Documents held open by a staff.
CREATE TABLE staffaccessdocument (
  StaffID INT NOT NULL,
  DocumentTypeID INT NOT NULL,
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  PRIMARY KEY (StaffID, DocumentTypeID, DocumentID, ShopID)
);

CREATE TABLE formatsetting (
  LangID INT NOT NULL PRIMARY KEY,
  CurrencyFormat VARCHAR(30) NOT NULL,
  MaterialQtyFormat VARCHAR(30) NOT NULL
);

CREATE TABLE ProgramPropertyValue (
  ProgramTypeID INT NOT NULL,
  PropertyID INT NOT NULL,
  KeyID INT NOT NULL,
  PropertyValue VARCHAR(255) NOT NULL DEFAULT '',
  PRIMARY KEY (ProgramTypeID, PropertyID, KeyID)
);

CREATE TABLE documenttype (
  DocumentTypeID INT NOT NULL PRIMARY KEY,
  DocumentTypeName VARCHAR(100) NOT NULL,
  NewDocumentOnlyFromTemplate TINYINT NOT NULL DEFAULT 0,
  CanEditDocDetailOnlyAmount TINYINT NOT NULL DEFAULT 0,
  CanReceiveAmountUpToPercent DECIMAL(5,2) NOT NULL DEFAULT 0
);

CREATE TABLE vendorgroup (
  vendorgroupid INT NOT NULL PRIMARY KEY,
  shopid INT NOT NULL,
  VendorGroupName VARCHAR(100) NOT NULL
);

CREATE TABLE vendors (
  VendorID INT NOT NULL PRIMARY KEY,
  VendorGroupID INT NOT NULL,
  ShopID INT NOT NULL,
  VendorName VARCHAR(100) NOT NULL
);

CREATE TABLE materials (
  MaterialID INT NOT NULL PRIMARY KEY,
  MaterialCode VARCHAR(50) NOT NULL UNIQUE,
  MaterialName VARCHAR(200) NOT NULL,
  SupplierMaterialCode VARCHAR(50) NOT NULL DEFAULT '',
  MaterialTaxType TINYINT NOT NULL DEFAULT 1
);

CREATE TABLE unitlarge (
  UnitLargeID INT NOT NULL PRIMARY KEY,
  UnitLargeName VARCHAR(50) NOT NULL
);

-- A material's units: UnitSmallRatio = how many of its smallest unit one such unit holds.
CREATE TABLE materialunit (
  MaterialID INT NOT NULL,
  UnitLargeID INT NOT NULL,
  UnitSmallRatio DECIMAL(18,4) NOT NULL DEFAULT 1,
  DefaultPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  IsDefault TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (MaterialID, UnitLargeID)
);

-- documenttypeid 1 = purchase order, 2 = receipt from PO; shopid = the document's inventory.
CREATE TABLE document (
  documentid INT NOT NULL,
  shopid INT NOT NULL,
  documenttypeid INT NOT NULL,
  DocumentNumber INT NOT NULL DEFAULT 0,
  DocumentDate DATE NOT NULL,
  documentstatus INT NOT NULL DEFAULT 0,
  documentidref INT NOT NULL DEFAULT 0,
  DocIDRefShopID INT NOT NULL DEFAULT 0,
  VendorID INT NOT NULL DEFAULT 0,
  issmallunit INT NOT NULL DEFAULT 0,
  OtherAmountDiscount DECIMAL(18,4) NOT NULL DEFAULT 0,
  DocumentHeader INT NOT NULL DEFAULT 0,
  remark TEXT NULL,
  InvoiceRef VARCHAR(100) NOT NULL DEFAULT '',
  InvoicePODate DATE NULL,
  InvoicePOTotalPriceBeforeVAT DECIMAL(18,4) NOT NULL DEFAULT 0,
  InvoicePOTotalPriceIncludeVAT DECIMAL(18,4) NOT NULL DEFAULT 0,
  InsertStaffID INT NOT NULL DEFAULT 0,
  InsertDate DATETIME NULL,
  UpdateStaffID INT NOT NULL DEFAULT 0,
  UpdateDate DATETIME NULL,
  ApproveStaffID INT NOT NULL DEFAULT 0,
  ApproveDate DATE NULL,
  CancelStaffID INT NOT NULL DEFAULT 0,
  CancelDate DATETIME NULL,
  PRIMARY KEY (documentid, shopid)
);

-- A document's lines; DocDetailIDRef = the PO line that a receipt line came from (0: none).
CREATE TABLE docdetail (
  DocDetailID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  documentid INT NOT NULL,
  shopid INT NOT NULL,
  MaterialID INT NOT NULL,
  UnitLargeID INT NOT NULL,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  UnitSmallAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  PricePerUnit DECIMAL(18,4) NOT NULL DEFAULT 0,
  DiscountAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  DiscountPercent DECIMAL(18,4) NOT NULL DEFAULT 0,
  VATType TINYINT NOT NULL DEFAULT 0,
  DocDetailIDRef INT NOT NULL DEFAULT 0,
  KEY (documentid, shopid),
  KEY (DocDetailIDRef)
);
