-- Sample data to use every job of the Receive from PO page by hand (and the tests' starting point).
INSERT INTO productlevel (ProductLevelID, ProductLevelName, VATPercent) VALUES
  (1, 'Main Store', 7), (2, 'Kitchen Store', 7);

INSERT INTO staffrole (StaffRoleID, StaffRoleName, CanReceivePO) VALUES
  (1, 'Store Manager', 1), (2, 'Store Clerk', 1), (3, 'Cashier', 0);

INSERT INTO staffs (StaffID, StaffRoleID, StaffFirstName, StaffLastName) VALUES
  (1, 1, 'Somchai', 'Jaidee'), (2, 2, 'Malee', 'Srisuk'), (3, 3, 'Anan', 'Boonmee');

INSERT INTO staffroleinventory (StaffRoleID, DocumentTypeID, ProductLevelID) VALUES
  (1, 1, 1), (1, 1, 2), (1, 2, 1), (1, 2, 2), (2, 2, 1), (2, 2, 2), (3, 1, 1);

INSERT INTO formatsetting (LangID, CurrencyFormat, MaterialQtyFormat) VALUES
  (1, '#,##0.00', '#,##0.00'), (2, '#,##0.00', '#,##0.00');

INSERT INTO documenttype (DocumentTypeID, DocumentTypeName, NewDocumentOnlyFromTemplate, CanEditDocDetailOnlyAmount, CanReceiveAmountUpToPercent) VALUES
  (1, 'Purchase Order', 0, 0, 0), (2, 'Receive from PO', 0, 0, 10);

INSERT INTO vendorgroup (vendorgroupid, shopid, VendorGroupName) VALUES
  (1, 1, 'Food Suppliers'), (2, 1, 'Packaging');

INSERT INTO vendors (VendorID, VendorGroupID, ShopID, VendorName) VALUES
  (1, 1, 1, 'Siam Fresh Co.'), (2, 1, 1, 'Bangkok Dry Goods'), (3, 2, 1, 'Thai Pack Ltd.');

INSERT INTO unitlarge (UnitLargeID, UnitLargeName) VALUES
  (1, 'kg'), (2, 'bag 25 kg'), (3, 'bottle'), (4, 'case 12'), (5, 'piece'), (6, 'pack 50'), (7, 'pack 100');

INSERT INTO materials (MaterialID, MaterialCode, MaterialName, SupplierMaterialCode, MaterialTaxType) VALUES
  (1, 'M001', 'Jasmine Rice', 'SF-R25', 0), (2, 'M002', 'Fish Sauce', 'SF-FS7', 1), (3, 'M003', 'Cooking Oil', 'BD-OIL1', 2),
  (4, 'M004', 'Takeaway Box', 'TP-B50', 1), (5, 'M005', 'Paper Bag', 'TP-P100', 1);

INSERT INTO materialunit (MaterialID, UnitLargeID, UnitSmallRatio, DefaultPrice, IsDefault) VALUES
  (1, 1, 1, 40, 0), (1, 2, 25, 950, 1), (2, 3, 1, 35, 0), (2, 4, 12, 400, 1), (3, 3, 1, 55, 1), (3, 4, 12, 620, 0),
  (4, 5, 1, 2.5, 0), (4, 6, 50, 110, 1), (5, 5, 1, 1.2, 0), (5, 7, 100, 100, 1);

-- Approved purchase orders (type 1, status 2).
INSERT INTO document (documentid, shopid, documenttypeid, DocumentNumber, DocumentDate, documentstatus, VendorID, remark, InsertStaffID, InsertDate, ApproveStaffID) VALUES
  (1, 1, 1, 1, '2026-12-01', 2, 1, 'Weekly food order', 1, '2026-12-01 09:00:00', 1),
  (2, 1, 1, 2, '2026-12-02', 2, 3, 'Packaging for December', 1, '2026-12-02 09:00:00', 1),
  (1, 2, 1, 1, '2026-12-03', 2, 2, 'Kitchen dry goods', 1, '2026-12-03 09:00:00', 1);

INSERT INTO docdetail (DocDetailID, documentid, shopid, MaterialID, UnitLargeID, Amount, UnitSmallAmount, PricePerUnit, DiscountAmount, DiscountPercent, VATType) VALUES
  (1, 1, 1, 1, 2, 4, 100, 950, 0, 0, 0),
  (2, 1, 1, 2, 4, 2, 24, 400, 0, 5, 1),
  (3, 1, 1, 3, 4, 3, 36, 620, 60, 0, 2),
  (4, 2, 1, 4, 6, 10, 500, 110, 0, 0, 1),
  (5, 2, 1, 5, 7, 5, 500, 100, 0, 10, 1),
  (6, 1, 2, 1, 1, 20, 20, 40, 0, 0, 0),
  (7, 1, 2, 3, 3, 6, 6, 55, 0, 0, 2);
