Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSInventoryPOROModule

    ''' <summary>
    ''' Receipts from purchase orders (document type 2 made from a type 1 PO).
    ''' Status: 0 made from a PO, never saved; 1 saved; 2 approved; 3 PO partly received; 4 PO finished; 99 cancelled.
    ''' VAT type: 0 N (none), 1 E (price excludes VAT), 2 V (price includes VAT).
    ''' Every Boolean member puts its reason into resultText when it answers False.
    ''' </summary>
    Public Class POSInventoryPOROModule
        ''' <summary>
        ''' All queries of the module use this one CDBUtil and this one connection, which must
        ''' already be open.
        ''' </summary>
        Private objDB As CDBUtil
        Private objCnn As MySqlConnection
        Private staffID As Integer
        ''' <summary>
        ''' The module's own inventory sets the VAT percent in CalculateMaterialTotalPrice and the
        ''' shop of a fresh document; loaded documents keep their own shop.
        ''' </summary>
        Private inventoryID As Integer
        Private langID As Integer

        ''' <summary>
        ''' The constructor only stores its arguments; no query runs until a member is called.
        ''' </summary>
        Public Sub New(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal inventoryID As Integer, ByVal langID As Integer)
            Me.objDB = objDB
            Me.objCnn = objCnn
            Me.staffID = staffID
            Me.inventoryID = inventoryID
            Me.langID = langID
        End Sub

#Region "Look-ups"
        Public Function GetDocumentTypePropertyData(ByVal documentTypeID As Integer) As DocumentTypeProperty_Data
            Dim result As New DocumentTypeProperty_Data
            ' Only the first row is read; a missing type leaves every property at zero.
            Dim dt As DataTable = objDB.List("SELECT * FROM documenttype WHERE DocumentTypeID=@p0", objCnn, documentTypeID)
            If dt.Rows.Count > 0 Then
                result.NewDocumentOnlyFromTemplate = CInt(dt.Rows(0)("NewDocumentOnlyFromTemplate"))
                result.CanEditDocDetailOnlyAmount = CInt(dt.Rows(0)("CanEditDocDetailOnlyAmount"))
                result.CanReceiveAmountUpToPercent = CDec(dt.Rows(0)("CanReceiveAmountUpToPercent"))
            End If
            Return result
        End Function

        ''' <summary>
        ''' Whether the staff's role may make receipts from purchase orders.
        ''' </summary>
        Public ReadOnly Property StaffCanPODocument As Boolean
            Get
                ' A staff with no row, or whose role has no row, gives False; any nonzero
                ' CanReceivePO gives True.
                Dim dt As DataTable = objDB.List("SELECT r.CanReceivePO FROM staffs s INNER JOIN staffrole r ON r.StaffRoleID=s.StaffRoleID WHERE s.StaffID=@p0", objCnn, staffID)
                Return dt.Rows.Count > 0 AndAlso CInt(dt.Rows(0)(0)) <> 0
            End Get
        End Property

        Public Function ListInventoryName(ByVal staffRoleID As Integer, ByVal documentTypeID As Integer, ByVal listInv As List(Of ListInventory_Data), ByRef resultText As String) As Boolean
            ' Unlike InventoryDefault, only inventories allowed for this document type are
            ' returned.
            Dim dt As DataTable = objDB.List("SELECT p.ProductLevelID, p.ProductLevelName FROM staffroleinventory s INNER JOIN productlevel p ON p.ProductLevelID=s.ProductLevelID WHERE s.StaffRoleID=@p0 AND s.DocumentTypeID=@p1 ORDER BY p.ProductLevelID", objCnn, staffRoleID, documentTypeID)
            ' Rows are appended to the caller's list without clearing it, so items already in the
            ' list count toward the answer.
            For Each row As DataRow In dt.Rows
                listInv.Add(New ListInventory_Data With {.InventoryID = CInt(row("ProductLevelID")), .InventoryName = CStr(row("ProductLevelName"))})
            Next
            If listInv.Count = 0 Then resultText = "This staff role may use no inventory for this document type."
            Return listInv.Count > 0
        End Function

        Public Function Vendor_ListVendorGroup(ByVal listVendorGroup As List(Of ListVendorGroup_Data), ByRef resultText As String) As Boolean
            ' Always answers True; an empty table only leaves the list unchanged.
            For Each row As DataRow In objDB.List("SELECT vendorgroupid, VendorGroupName FROM vendorgroup ORDER BY VendorGroupName", objCnn).Rows
                listVendorGroup.Add(New ListVendorGroup_Data With {.VendorGroupID = CInt(row("vendorgroupid")), .VendorGroupName = CStr(row("VendorGroupName"))})
            Next
            Return True
        End Function

        Public Function Vendor_ListVendor(ByVal vendorGroupID As Integer, ByVal vendorGroupShopID As Integer, ByVal listVendor As List(Of ListVendorDetail_Data), ByRef resultText As String) As Boolean
            ' A vendor must match both the group and the group's shop, as given by VendorGroupID
            ' and VendorGroupShopID of a loaded document.
            For Each row As DataRow In objDB.List("SELECT VendorID, VendorName FROM vendors WHERE VendorGroupID=@p0 AND ShopID=@p1 ORDER BY VendorName", objCnn, vendorGroupID, vendorGroupShopID).Rows
                listVendor.Add(New ListVendorDetail_Data With {.VendorID = CInt(row("VendorID")), .VendorName = CStr(row("VendorName"))})
            Next
            Return True
        End Function

        ''' <summary>
        ''' The material of this exact code; AddAmount = what the document's PO still awaits of it, in the PO line's unit.
        ''' </summary>
        Public Function Material_GetMaterialByCode(ByVal materialCode As String, ByVal doc As Document_Data, ByVal listMaterial As List(Of ListMaterialDetail_Data), ByRef resultText As String) As Boolean
            ' Only the first row is used if several materials share the code.
            Dim dt As DataTable = objDB.List("SELECT MaterialID, MaterialName, MaterialTaxType FROM materials WHERE MaterialCode=@p0", objCnn, materialCode)
            If dt.Rows.Count = 0 Then
                resultText = "No material has the code " & materialCode & "."
                Return False
            End If
            Dim material As New ListMaterialDetail_Data With {.MaterialID = CInt(dt.Rows(0)("MaterialID")), .MaterialName = CStr(dt.Rows(0)("MaterialName")), .MaterialTaxType = CInt(dt.Rows(0)("MaterialTaxType"))}
            ' The document itself is excluded from the received sums, so its own approved amounts
            ' still count as awaited. Example: a PO line of 10 boxes holds 120 small units (ratio
            ' 12); if approved receipts took 60, it awaits 60, and 60 / 12 gives 5 boxes. If the
            ' material appears on several PO lines, their amounts are added.
            For Each row As DataRow In POLines(doc.DocumentRefID, doc.DocumentRefShopID, doc.DocumentID, doc.DocumentShopID).Rows
                If CInt(row("MaterialID")) = material.MaterialID Then material.AddAmount += Awaits(row) / Ratio(row)
            Next
            ' The material is added even when AddAmount is 0.
            listMaterial.Add(material)
            Return True
        End Function

        ''' <summary>
        ''' The units of a material with their default price and default flag.
        ''' </summary>
        Public Function GetMaterialUnitNameForAddUpdateDocDetail(ByVal doc As Document_Data, ByVal docDetailID As Integer, ByVal materialID As Integer, ByVal flag As Boolean, ByVal shopID As Integer) As List(Of MaterialUnitForDocDetail_Data)
            Dim result As New List(Of MaterialUnitForDocDetail_Data)
            ' Ordered by UnitSmallRatio, so smaller units come first; any nonzero IsDefault
            ' becomes True.
            For Each row As DataRow In objDB.List("SELECT mu.UnitLargeID, u.UnitLargeName, mu.DefaultPrice, mu.IsDefault FROM materialunit mu INNER JOIN unitlarge u ON u.UnitLargeID=mu.UnitLargeID WHERE mu.MaterialID=@p0 ORDER BY mu.UnitSmallRatio", objCnn, materialID).Rows
                result.Add(New MaterialUnitForDocDetail_Data With {.UnitLargeID = CInt(row("UnitLargeID")), .UnitLargeName = CStr(row("UnitLargeName")), .DefaultPrice = CDec(row("DefaultPrice")), .IsDefault = CInt(row("IsDefault")) <> 0})
            Next
            Return result
        End Function
#End Region

#Region "Money"
        ''' <summary>
        ''' Net price of a line in the module's inventory: discount is an amount, or a percent when isPercent.
        ''' </summary>
        Public Function CalculateMaterialTotalPrice(ByVal amount As Decimal, ByVal pricePerUnit As Decimal, ByVal discount As Decimal, ByVal isPercent As Boolean, ByVal vatType As Integer) As Decimal
            ' isPercent decides which discount slot gets the value; the other is set to 0. The
            ' result is index 2, the net price. Example: amount 3, price 100, 10 percent, type 1,
            ' VAT 7: gross 300, discount 30, net 270. The VAT of 18.9 is not included.
            Return LinePrice(amount, pricePerUnit, If(isPercent, 0D, discount), If(isPercent, discount, 0D), vatType, VATPercent(inventoryID))(2)
        End Function

        ''' <summary>
        ''' {gross, discount, net, VAT} of a line under the inventory's VAT percent.
        ''' </summary>
        Private Shared Function LinePrice(ByVal amount As Decimal, ByVal pricePerUnit As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByVal vatPercent As Decimal) As Decimal()
            Dim gross As Decimal = amount * pricePerUnit
            ' A nonzero discount amount wins; only when it is zero is the percent applied, so both
            ' zero means no discount. Example: gross 300 with percent 10 gives 30.
            Dim discount As Decimal = If(discountAmount <> 0, discountAmount, gross * discountPercent / 100)
            Dim after As Decimal = gross - discount
            Dim vat As Decimal = 0
            Select Case vatType
                Case 1
                    ' Type 1 adds VAT on top; the net price stays unchanged.
                    vat = after * vatPercent / 100
                Case 2
                    ' Type 2 prices include VAT, so the VAT share is taken out of the price.
                    ' Example: 107 at 7 percent gives 107 × 7 / 107 = 7 VAT and net 100. Type 0
                    ' and any other value leave VAT at 0.
                    vat = after * vatPercent / (100 + vatPercent)
                    after -= vat
            End Select
            ' Callers read the results by position: 0 gross, 1 discount, 2 net, 3 VAT.
            Return {gross, discount, after, vat}
        End Function

        Private Function VATPercent(ByVal shopID As Integer) As Decimal
            ' The VAT percent belongs to the inventory (productlevel); an unknown inventory gives
            ' 0, which means no VAT on any line.
            Dim dt As DataTable = objDB.List("SELECT VATPercent FROM productlevel WHERE ProductLevelID=@p0", objCnn, shopID)
            Return If(dt.Rows.Count > 0, CDec(dt.Rows(0)(0)), 0D)
        End Function
#End Region

#Region "Loading a receipt"
        ''' <summary>
        ''' The staff's newest document of the type in status 0 or 1; none found answers True with foundDocument False
        ''' and a fresh document of the module's inventory.
        ''' </summary>
        Public Function CompareDocument_SearchWorkingDocumentForThisStaff(ByVal staffID As Integer, ByVal documentTypeID As Integer, ByRef foundDocument As Boolean, ByRef docData As DocumentWithCompareMaterial_Data, ByRef resultText As String) As Boolean
            ' Uses the staffID argument, not the module's own staff. InsertDate decides which is
            ' newest, and documentid breaks ties; only status 0 or 1 counts, so approved or
            ' cancelled receipts are never resumed.
            Dim dt As DataTable = objDB.List("SELECT documentid, shopid FROM document WHERE documenttypeid=@p0 AND InsertStaffID=@p1 AND documentstatus IN (0,1) ORDER BY InsertDate DESC, documentid DESC LIMIT 1", objCnn, documentTypeID, staffID)
            foundDocument = dt.Rows.Count > 0
            If foundDocument Then
                ' When a document is found, the answer and resultText come from the full load.
                Return CompareDocument_LoadDocumentDetail(CInt(dt.Rows(0)("documentid")), CInt(dt.Rows(0)("shopid")), False, 0, 0, docData, resultText)
            End If
            ' A fresh document has id 0, status -1 and no lines; ref ids stay 0, so POLines finds
            ' no PO for it.
            docData = New DocumentWithCompareMaterial_Data
            docData.MainDocument.DocumentShopID = inventoryID
            docData.MainDocument.DocumentTypeID = documentTypeID
            ' An unknown type leaves the type name blank.
            Dim typeName As DataTable = objDB.List("SELECT DocumentTypeName FROM documenttype WHERE DocumentTypeID=@p0", objCnn, documentTypeID)
            If typeName.Rows.Count > 0 Then docData.MainDocument.DocumentTypeName = CStr(typeName.Rows(0)(0))
            docData.MainDocument.DocumentTypeProperty = GetDocumentTypePropertyData(documentTypeID)
            Return True
        End Function

        ''' <summary>
        ''' The whole receipt: header, PO reference, vendor group, type, lines with their prices and compare data, summary.
        ''' </summary>
        Public Function CompareDocument_LoadDocumentDetail(ByVal documentID As Integer, ByVal shopID As Integer, ByVal flag As Boolean, ByVal oldDocumentID As Integer, ByVal oldShopID As Integer, ByRef docData As DocumentWithCompareMaterial_Data, ByRef resultText As String) As Boolean
            ' The LEFT JOINs let the receipt load even when its type, vendor, vendor group or PO
            ' is missing; the resulting nulls are handled with NZ below. Every document is found
            ' by its id and shop together, because ids are only unique within a shop.
            Dim dt As DataTable = objDB.List("SELECT d.*, t.DocumentTypeName, v.VendorGroupID, g.shopid AS VendorGroupShopID, po.DocumentNumber AS RefNumber, po.documentstatus AS RefStatus " &
                "FROM document d LEFT JOIN documenttype t ON t.DocumentTypeID=d.documenttypeid LEFT JOIN vendors v ON v.VendorID=d.VendorID " &
                "LEFT JOIN vendorgroup g ON g.vendorgroupid=v.VendorGroupID LEFT JOIN document po ON po.documentid=d.documentidref AND po.shopid=d.DocIDRefShopID " &
                "WHERE d.documentid=@p0 AND d.shopid=@p1", objCnn, documentID, shopID)
            If dt.Rows.Count = 0 Then
                resultText = "No document " & documentID & " in inventory " & shopID & "."
                Return False
            End If
            Dim row As DataRow = dt.Rows(0)
            ' Columns read with plain CInt, CStr or CDate must not be null. A missing PO gives ref
            ' status 0, and a null invoice date becomes the default Date.
            Dim doc As New Document_Data With {
                .DocumentID = documentID, .DocumentShopID = shopID, .DocumentTypeID = CInt(row("documenttypeid")),
                .DocumentTypeName = CStr(NZ(row("DocumentTypeName"), "")), .DocumentNumber = CStr(row("DocumentNumber")),
                .DocumentStatus = CInt(row("documentstatus")), .DocumentDate = CDate(row("DocumentDate")), .DocumentNote = CStr(NZ(row("remark"), "")),
                .DocumentRefID = CInt(row("documentidref")), .DocumentRefShopID = CInt(row("DocIDRefShopID")),
                .DocumentRefNumber = CStr(NZ(row("RefNumber"), "")), .DocumentRefStatus = CInt(NZ(row("RefStatus"))),
                .VendorID = CInt(row("VendorID")), .VendorGroupID = CInt(NZ(row("VendorGroupID"), -1)), .VendorGroupShopID = CInt(NZ(row("VendorGroupShopID"))),
                .InvoiceRef = CStr(row("InvoiceRef")), .InvoicePODate = CDate(NZ(row("InvoicePODate"), Nothing)),
                .InvoicePOTotalPriceBeforeVAT = CDec(row("InvoicePOTotalPriceBeforeVAT")), .InvoicePOTotalPriceIncludeVAT = CDec(row("InvoicePOTotalPriceIncludeVAT")),
                .InsertStaffID = CInt(row("InsertStaffID")), .UpdateStaffID = CInt(row("UpdateStaffID")),
                .ApproveDocStaffID = CInt(row("ApproveStaffID")), .CancelStaffID = CInt(row("CancelStaffID")),
                .DocumentTypeProperty = GetDocumentTypePropertyData(CInt(row("documenttypeid")))}

            ' Keyed by the PO's DocDetailID, so each receipt line finds its PO line through
            ' DocDetailIDRef. The receipt itself is excluded from the received sums.
            Dim poLinesByID As New Dictionary(Of Integer, DataRow)
            For Each poLine As DataRow In POLines(doc.DocumentRefID, doc.DocumentRefShopID, documentID, shopID).Rows
                poLinesByID(CInt(poLine("DocDetailID"))) = poLine
            Next
            ' One VAT percent, that of the receipt's inventory, prices both the receipt lines and
            ' their PO lines.
            Dim vat As Decimal = VATPercent(shopID)
            Dim compareList As New List(Of CompareMaterial_Data)
            ' Ordered by DocDetailID, so DocDetailList and compareList are filled in step and
            ' share the same indexes.
            For Each line As DataRow In objDB.List("SELECT dd.*, m.MaterialCode, m.MaterialName, m.SupplierMaterialCode, u.UnitLargeName FROM docdetail dd " &
                    "LEFT JOIN materials m ON m.MaterialID=dd.MaterialID LEFT JOIN unitlarge u ON u.UnitLargeID=dd.UnitLargeID " &
                    "WHERE dd.documentid=@p0 AND dd.shopid=@p1 ORDER BY dd.DocDetailID", objCnn, documentID, shopID).Rows
                Dim detail As New DocDetail_Data With {
                    .DocDetailID = CInt(line("DocDetailID")), .MaterialCode = CStr(NZ(line("MaterialCode"), "")), .MaterialName = CStr(NZ(line("MaterialName"), "")),
                    .SupplierMaterialCode = CStr(NZ(line("SupplierMaterialCode"), "")), .UnitID = CInt(line("UnitLargeID")), .UnitName = CStr(NZ(line("UnitLargeName"), "")),
                    .Amount = CDec(line("Amount")), .UnitSmallAmount = CDec(line("UnitSmallAmount")), .PricePerUnit = CDec(line("PricePerUnit")),
                    .DiscountAmount = CDec(line("DiscountAmount")), .DiscountPercent = CDec(line("DiscountPercent")), .MaterialVATType = CInt(line("VATType"))}
                Dim price As Decimal() = LinePrice(detail.Amount, detail.PricePerUnit, detail.DiscountAmount, detail.DiscountPercent, detail.MaterialVATType, vat)
                detail.MaterialDiscount = price(1)
                detail.MaterialNetPrice = price(2)
                detail.MaterialVAT = price(3)
                ' SubTotal sums gross prices before discount; Discount, NetPrice and TotalVAT sum
                ' the other slots.
                doc.DocSummary.SubTotal += price(0)
                doc.DocSummary.Discount += price(1)
                doc.DocSummary.NetPrice += price(2)
                doc.DocSummary.TotalVAT += price(3)

                ' Left all zero, with UnitRatio 1, when the line has no matching PO line; it is
                ' still added so the indexes stay aligned.
                Dim compare As New CompareMaterial_Data
                Dim poLine As DataRow = Nothing
                If poLinesByID.TryGetValue(CInt(line("DocDetailIDRef")), poLine) Then
                    ' The reference uses the PO line's full ordered amount, not the amount still
                    ' awaited.
                    Dim reference As Decimal() = LinePrice(CDec(poLine("Amount")), CDec(poLine("PricePerUnit")), CDec(poLine("DiscountAmount")), CDec(poLine("DiscountPercent")), CInt(poLine("VATType")), vat)
                    detail.ReferenceNetPrice = reference(2)
                    detail.ReferenceProductTax = reference(3)
                    compare.OriginalDisplayAmount = CDec(poLine("Amount"))
                    compare.OriginalSmallAmount = CDec(poLine("UnitSmallAmount"))
                    compare.RequestSmallAmount = Awaits(poLine)
                    compare.MainMaterialData.UnitSmallAmount = compare.RequestSmallAmount
                    ' This is the inverse of Ratio. Example: 10 boxes equal 120 small units, so
                    ' the ratio is 12 and UnitRatio is 1/12; 60 awaited × 1/12 gives 5 boxes. A PO
                    ' line with Amount 0 has ratio 1, so UnitRatio is also 1.
                    compare.MainMaterialData.UnitRatio = 1 / Ratio(poLine)
                End If
                doc.DocDetailList.Add(detail)
                compareList.Add(compare)
            Next
            ' For type 2 lines the VAT was already taken out of the net price, so it is counted
            ' only once here.
            doc.DocSummary.GrandTotal = doc.DocSummary.NetPrice + doc.DocSummary.TotalVAT
            ' docData is replaced only on success; on failure it keeps what the caller passed in.
            docData = New DocumentWithCompareMaterial_Data With {.MainDocument = doc, .CompareWithMaterialList = compareList}
            Return True
        End Function

        ''' <summary>
        ''' The lines of a PO with ReceivedSmallAmount: the small amounts that the PO's approved receipts,
        ''' all but the one given, took from each line.
        ''' </summary>
        Private Function POLines(ByVal poID As Integer, ByVal poShopID As Integer, ByVal exceptDocumentID As Integer, ByVal exceptShopID As Integer) As DataTable
            ' The subquery sums, per PO line, the small amounts of type 2 receipts in status 2
            ' only, so unsaved, saved or cancelled receipts reserve nothing. The join requires the
            ' referenced document to be type 1; a reference to anything else gives no rows. Ids
            ' made by NewRODocumentFromPO start at 1, so passing 0, 0 excludes none of them.
            Return objDB.List("SELECT p.*, (SELECT COALESCE(SUM(r.UnitSmallAmount),0) FROM docdetail r INNER JOIN document d ON d.documentid=r.documentid AND d.shopid=r.shopid " &
                "WHERE r.DocDetailIDRef=p.DocDetailID AND d.documenttypeid=2 AND d.documentstatus=2 AND NOT (d.documentid=@p2 AND d.shopid=@p3)) AS ReceivedSmallAmount " &
                "FROM docdetail p INNER JOIN document po ON po.documentid=p.documentid AND po.shopid=p.shopid AND po.documenttypeid=1 " &
                "WHERE p.documentid=@p0 AND p.shopid=@p1 ORDER BY p.DocDetailID", objCnn, poID, poShopID, exceptDocumentID, exceptShopID)
        End Function

        ''' <summary>What a PO line still awaits, in small units.</summary>
        Private Shared Function Awaits(ByVal poLine As DataRow) As Decimal
            ' Never negative: 130 received against 120 ordered gives 0, not -10.
            Return Math.Max(0D, CDec(poLine("UnitSmallAmount")) - CDec(poLine("ReceivedSmallAmount")))
        End Function

        ''' <summary>Small units per unit of a line.</summary>
        Private Shared Function Ratio(ByVal line As DataRow) As Decimal
            ' An Amount of 0 gives ratio 1, which avoids a division by zero.
            Return If(CDec(line("Amount")) = 0, 1D, CDec(line("UnitSmallAmount")) / CDec(line("Amount")))
        End Function

        Private Shared Function NZ(ByVal value As Object, Optional ByVal ifNull As Object = 0) As Object
            ' Without a second argument a null becomes 0.
            Return If(IsDBNull(value), ifNull, value)
        End Function
#End Region

#Region "Actions"
        ''' <summary>
        ''' A status-0 receipt of a PO in status 2 or 3, one line per PO line still awaited.
        ''' </summary>
        Public Function NewRODocumentFromPO(ByVal documentTypeID As Integer, ByVal poID As Integer, ByVal poShopID As Integer, ByVal poStatus As Integer, ByVal shopID As Integer, ByVal doc As Document_Data, ByRef resultText As String) As Boolean
            Dim po As DataTable = objDB.List("SELECT documentstatus, VendorID FROM document WHERE documentid=@p0 AND shopid=@p1 AND documenttypeid=1", objCnn, poID, poShopID)
            If po.Rows.Count = 0 Then
                resultText = "No purchase order " & poID & " in inventory " & poShopID & "."
                Return False
            End If
            ' The status is read from the database; the poStatus argument plays no part in this
            ' test.
            If CInt(po.Rows(0)("documentstatus")) <> 2 AndAlso CInt(po.Rows(0)("documentstatus")) <> 3 Then
                resultText = "Only an approved or partly received purchase order can be received."
                Return False
            End If
            ' Passing 0, 0 counts every approved receipt, so only PO lines with something still
            ' awaited become lines of the new receipt.
            Dim awaited As List(Of DataRow) = POLines(poID, poShopID, 0, 0).Rows.Cast(Of DataRow).Where(Function(line) Awaits(line) > 0).ToList()
            If awaited.Count = 0 Then
                resultText = "Nothing of this purchase order is left to receive."
                Return False
            End If
            ' The id is the next one within the shop; the number is the next one within the shop
            ' and document type. Both are read before the insert.
            Dim documentID As Integer = CInt(objDB.List("SELECT COALESCE(MAX(documentid),0)+1 FROM document WHERE shopid=@p0", objCnn, shopID).Rows(0)(0))
            Dim number As Integer = CInt(objDB.List("SELECT COALESCE(MAX(DocumentNumber),0)+1 FROM document WHERE shopid=@p0 AND documenttypeid=@p1", objCnn, shopID, documentTypeID).Rows(0)(0))
            ' The receipt starts in status 0, dated today, and takes the PO's vendor.
            objDB.sqlExecute("INSERT INTO document (documentid, shopid, documenttypeid, DocumentNumber, DocumentDate, documentstatus, documentidref, DocIDRefShopID, VendorID, InsertStaffID, InsertDate) " &
                "VALUES (@p0, @p1, @p2, @p3, @p4, 0, @p5, @p6, @p7, @p8, NOW())", objCnn, documentID, shopID, documentTypeID, number, Date.Today, poID, poShopID, po.Rows(0)("VendorID"), staffID)
            For Each line As DataRow In awaited
                ' Amount is the awaited small amount converted back into the PO line's unit (60 /
                ' 12 = 5 boxes). Price, discount and VAT type are copied from the PO line, and
                ' DocDetailIDRef links the new line back to it.
                objDB.sqlExecute("INSERT INTO docdetail (documentid, shopid, MaterialID, UnitLargeID, Amount, UnitSmallAmount, PricePerUnit, DiscountAmount, DiscountPercent, VATType, DocDetailIDRef) " &
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)", objCnn, documentID, shopID, line("MaterialID"), line("UnitLargeID"), Awaits(line) / Ratio(line), Awaits(line),
                    line("PricePerUnit"), line("DiscountAmount"), line("DiscountPercent"), line("VATType"), line("DocDetailID"))
            Next
            ' Only the ids and status are set on doc; the lines are read later by
            ' CompareDocument_LoadDocumentDetail.
            doc.DocumentID = documentID
            doc.DocumentShopID = shopID
            doc.DocumentStatus = 0
            Return True
        End Function

        Public Function SaveROFromPODocumentDataIntoDB(ByVal doc As Document_Data, ByVal documentDate As Date, ByVal note As String, ByVal invoiceRef As String, ByRef resultText As String) As Boolean
            ' The status test sits in the WHERE clause, so zero affected rows means the receipt is
            ' missing or not in status 0 or 1. Saving moves status 0 to 1.
            If objDB.sqlExecute("UPDATE document SET documentstatus=1, DocumentDate=@p0, remark=@p1, InvoiceRef=@p2, UpdateStaffID=@p3, UpdateDate=NOW() WHERE documentid=@p4 AND shopid=@p5 AND documentstatus IN (0,1)",
                    objCnn, documentDate, note, invoiceRef, staffID, doc.DocumentID, doc.DocumentShopID) = 0 Then
                resultText = "Only a receipt that is neither approved nor cancelled can be saved."
                Return False
            End If
            doc.DocumentStatus = 1
            doc.UpdateStaffID = staffID
            Return True
        End Function

        ''' <summary>
        ''' The supplier invoice's date (Nothing: none) and totals.
        ''' </summary>
        Public Function SaveInvoicePODataForRODocumentIntoDB(ByVal doc As Document_Data, ByVal invoiceDate As Date, ByVal totalPriceBeforeVAT As Decimal, ByVal totalPriceIncludeVAT As Decimal, ByRef resultText As String) As Boolean
            ' A Nothing date is passed as a null parameter, which stores null. The status is not
            ' changed.
            If objDB.sqlExecute("UPDATE document SET InvoicePODate=@p0, InvoicePOTotalPriceBeforeVAT=@p1, InvoicePOTotalPriceIncludeVAT=@p2 WHERE documentid=@p3 AND shopid=@p4 AND documentstatus IN (0,1)",
                    objCnn, If(invoiceDate = Nothing, Nothing, CObj(invoiceDate)), totalPriceBeforeVAT, totalPriceIncludeVAT, doc.DocumentID, doc.DocumentShopID) = 0 Then
                resultText = "Only a receipt that is neither approved nor cancelled can be saved."
                Return False
            End If
            Return True
        End Function

        Public Function AddDocDetailForRODocument(ByVal doc As Document_Data, ByVal materialID As Integer, ByVal amount As Decimal, ByVal unitID As Integer, ByVal pricePerUnit As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean
            ' The status is checked in the database, not taken from doc.DocumentStatus.
            If Not IsWorking(doc, resultText) Then Return False
            ' The first PO line of the material, by DocDetailID, becomes the reference; when the
            ' PO has none, 0 is stored.
            Dim poLine As DataTable = objDB.List("SELECT DocDetailID FROM docdetail WHERE documentid=@p0 AND shopid=@p1 AND MaterialID=@p2 ORDER BY DocDetailID LIMIT 1", objCnn, doc.DocumentRefID, doc.DocumentRefShopID, materialID)
            ' The small amount is amount × UnitRatio: 5 boxes at ratio 12 give 60. The answer is
            ' True whatever the insert affects.
            objDB.sqlExecute("INSERT INTO docdetail (documentid, shopid, MaterialID, UnitLargeID, Amount, UnitSmallAmount, PricePerUnit, DiscountAmount, DiscountPercent, VATType, DocDetailIDRef) " &
                "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)", objCnn, doc.DocumentID, doc.DocumentShopID, materialID, unitID, amount, amount * UnitRatio(materialID, unitID),
                pricePerUnit, discountAmount, discountPercent, vatType, If(poLine.Rows.Count > 0, poLine.Rows(0)(0), 0))
            Return True
        End Function

        ''' <summary>
        ''' Change the line at index of doc.DocDetailList.
        ''' </summary>
        Public Function UpdateDocDetailForRODocument(ByVal doc As Document_Data, ByVal index As Integer, ByVal materialID As Integer, ByVal amount As Decimal, ByVal unitID As Integer, ByVal pricePerUnit As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean
            If Not IsWorking(doc, resultText) Then Return False
            If index < 0 OrElse index >= doc.DocDetailList.Count Then
                resultText = "The receipt has no such line."
                Return False
            End If
            ' The WHERE also names the document, so a line id from another document changes
            ' nothing. DocDetailIDRef is left as it was.
            objDB.sqlExecute("UPDATE docdetail SET MaterialID=@p0, UnitLargeID=@p1, Amount=@p2, UnitSmallAmount=@p3, PricePerUnit=@p4, DiscountAmount=@p5, DiscountPercent=@p6, VATType=@p7 " &
                "WHERE DocDetailID=@p8 AND documentid=@p9 AND shopid=@p10", objCnn, materialID, unitID, amount, amount * UnitRatio(materialID, unitID), pricePerUnit, discountAmount, discountPercent, vatType,
                doc.DocDetailList(index).DocDetailID, doc.DocumentID, doc.DocumentShopID)
            Return True
        End Function

        Public Function DeleteDocDetail(ByVal docDetailIDs As Integer(), ByVal doc As Document_Data, ByRef resultText As String) As Boolean
            If Not IsWorking(doc, resultText) Then Return False
            ' Ids that do not belong to this document delete nothing; an empty array answers True
            ' and changes nothing.
            For Each docDetailID As Integer In docDetailIDs
                objDB.sqlExecute("DELETE FROM docdetail WHERE DocDetailID=@p0 AND documentid=@p1 AND shopid=@p2", objCnn, docDetailID, doc.DocumentID, doc.DocumentShopID)
            Next
            Return True
        End Function

        Private Function IsWorking(ByVal doc As Document_Data, ByRef resultText As String) As Boolean
            Dim dt As DataTable = objDB.List("SELECT documentstatus FROM document WHERE documentid=@p0 AND shopid=@p1", objCnn, doc.DocumentID, doc.DocumentShopID)
            ' A missing document is treated like an approved one and answers False.
            If dt.Rows.Count > 0 AndAlso (CInt(dt.Rows(0)(0)) = 0 OrElse CInt(dt.Rows(0)(0)) = 1) Then Return True
            resultText = "Lines can be changed only while the receipt is neither approved nor cancelled."
            Return False
        End Function

        ''' <summary>Small units per unit of a material (1 when the unit is not the material's).</summary>
        Private Function UnitRatio(ByVal materialID As Integer, ByVal unitID As Integer) As Decimal
            ' Units are matched per material; an unknown pair gives ratio 1, which stores the
            ' amount unchanged as small units.
            Dim dt As DataTable = objDB.List("SELECT UnitSmallRatio FROM materialunit WHERE MaterialID=@p0 AND UnitLargeID=@p1", objCnn, materialID, unitID)
            Return If(dt.Rows.Count > 0, CDec(dt.Rows(0)(0)), 1D)
        End Function

        Public Function CancelDocument(ByVal doc As Document_Data, ByRef resultText As String) As Boolean
            ' Only status 0 or 1 can become 99; zero affected rows means the receipt was already
            ' approved, cancelled or missing.
            If objDB.sqlExecute("UPDATE document SET documentstatus=99, CancelStaffID=@p0, CancelDate=NOW() WHERE documentid=@p1 AND shopid=@p2 AND documentstatus IN (0,1)", objCnn, staffID, doc.DocumentID, doc.DocumentShopID) = 0 Then
                resultText = "Only a receipt that is neither approved nor cancelled can be cancelled."
                Return False
            End If
            doc.DocumentStatus = 99
            doc.CancelStaffID = staffID
            Return True
        End Function

        ''' <summary>
        ''' A receipt dated after today can not be approved; else newDocumentDate is its date.
        ''' </summary>
        Public Function Document_CheckValidDateForApproveDocument(ByVal doc As Document_Data, ByRef newDocumentDate As Date, ByRef resultText As String) As Boolean
            ' Only the day is compared, so a receipt dated today with a later time may still be
            ' approved.
            If doc.DocumentDate.Date > Date.Today Then
                resultText = "A receipt dated after today can not be approved."
                Return False
            End If
            newDocumentDate = doc.DocumentDate
            Return True
        End Function

        ''' <summary>
        ''' Approve a saved receipt; its PO becomes 4 when all its lines are received in full by approved receipts, else 3.
        ''' </summary>
        Public Function ApproveROFromPODocumentData(ByVal doc As Document_Data, ByVal approveDate As Date, ByRef resultText As String) As Boolean
            ' Only status 1 qualifies, so an unsaved status 0 receipt must be saved first.
            If objDB.sqlExecute("UPDATE document SET documentstatus=2, ApproveStaffID=@p0, ApproveDate=@p1 WHERE documentid=@p2 AND shopid=@p3 AND documentstatus=1", objCnn, staffID, approveDate, doc.DocumentID, doc.DocumentShopID) = 0 Then
                resultText = "Only a saved receipt can be approved."
                Return False
            End If
            doc.DocumentStatus = 2
            doc.ApproveDocStaffID = staffID
            ' POLines runs after the approval, so this receipt's amounts now count as received.
            ' Example: 120 ordered, 60 taken earlier and 60 now gives 0 awaited and status 4. A PO
            ' with no lines also gives finished.
            Dim finished As Boolean = POLines(doc.DocumentRefID, doc.DocumentRefShopID, 0, 0).Rows.Cast(Of DataRow).All(Function(line) Awaits(line) = 0)
            ' The PO changes only while it is in status 2 or 3; a PO already in 4 or 99 is left as
            ' it is, doc.DocumentRefStatus is not updated, and the answer is still True.
            If objDB.sqlExecute("UPDATE document SET documentstatus=@p0 WHERE documentid=@p1 AND shopid=@p2 AND documenttypeid=1 AND documentstatus IN (2,3)", objCnn, If(finished, 4, 3), doc.DocumentRefID, doc.DocumentRefShopID) > 0 Then
                doc.DocumentRefStatus = If(finished, 4, 3)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Close the receipt's PO (status 2 or 3 becomes 4): it will not be delivered in full.
        ''' </summary>
        Public Function FinishPODocumentDataFromRO(ByVal doc As Document_Data, ByRef resultText As String) As Boolean
            ' The PO is closed whatever it still awaits.
            If objDB.sqlExecute("UPDATE document SET documentstatus=4, UpdateStaffID=@p0, UpdateDate=NOW() WHERE documentid=@p1 AND shopid=@p2 AND documenttypeid=1 AND documentstatus IN (2,3)", objCnn, staffID, doc.DocumentRefID, doc.DocumentRefShopID) = 0 Then
                resultText = "Only an approved or partly received purchase order can be closed."
                Return False
            End If
            doc.DocumentRefStatus = 4
            Return True
        End Function
#End Region

    End Class

End Namespace
