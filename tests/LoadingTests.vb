''' <summary>
''' Loading a receipt: its compare data, prices and the look-ups.
''' </summary>
Public Class LoadingTests
    Inherits ModuleTest

    <Fact>
    Public Sub WhatAPOLineAwaitsCountsApprovedReceiptsOnlyAndNotThisOne()
        ' The third value is set to 10, so the PO line is 10 cases of 12, which is 120 small
        ' units. The first receipt takes 4 cases (48) and is approved, so the second receipt
        ' awaits 6 cases, which is 120 − 48 = 72 small units.
        Dim poID As Integer = NewPO(2, FishSauce.Select(Function(v, i) If(i = 2, 10D, v)).ToArray())   ' 10 cases of 12
        Dim first As DocumentWithCompareMaterial_Data = NewReceipt(poID)
        Assert.True(inv.UpdateDocDetailForRODocument(first.MainDocument, 0, 2, 4, 4, 400, 0, 5, 1, resultText), resultText)
        Approve(first)
        Dim second As DocumentWithCompareMaterial_Data = NewReceipt(poID)
        Dim third As DocumentWithCompareMaterial_Data = NewReceipt(poID)

        Dim compare As CompareMaterial_Data = second.CompareWithMaterialList(0)
        Assert.Equal(6D, second.MainDocument.DocDetailList(0).Amount)
        Assert.Equal(10D, compare.OriginalDisplayAmount)
        Assert.Equal(120D, compare.OriginalSmallAmount)
        Assert.Equal(72D, compare.RequestSmallAmount)
        Assert.Equal(72D, compare.MainMaterialData.UnitSmallAmount)
        ' The unit ratio times 12 rounds to 1, so the ratio is one twelfth.
        Assert.Equal(1D, Math.Round(compare.MainMaterialData.UnitRatio * 12, 20))
        Assert.Equal(3, second.MainDocument.DocumentRefStatus)
        ' the first receipt does not count itself, nor the working receipts after it
        Assert.Equal(120D, Load(first.MainDocument.DocumentID).CompareWithMaterialList(0).RequestSmallAmount)
        Approve(second)
        Assert.Equal(0D, Load(third.MainDocument.DocumentID).CompareWithMaterialList(0).RequestSmallAmount)
        ' what the material still awaits, in the PO line's unit
        Dim found As New List(Of ListMaterialDetail_Data)
        ' AddAmount is what the PO line still awaits: 0 here, and 2 on a fresh fish sauce PO. A
        ' code that matches no material answers False with a reason.
        Assert.True(inv.Material_GetMaterialByCode("M002", third.MainDocument, found, resultText))
        Assert.Equal(0D, found(0).AddAmount)
        found.Clear()
        Assert.True(inv.Material_GetMaterialByCode("M002", NewReceipt(NewPO(2, FishSauce)).MainDocument, found, resultText))
        Assert.Equal(2D, found(0).AddAmount)
        Assert.False(inv.Material_GetMaterialByCode("M0", first.MainDocument, found, resultText))
        Assert.NotEqual("", resultText)
    End Sub

    <Fact>
    Public Sub LinesAndSummaryFollowTheMoneyRules()
        Dim docData As DocumentWithCompareMaterial_Data = NewReceipt(NewPO(2, Rice, FishSauce, CookingOil))
        Dim lines As List(Of DocDetail_Data) = docData.MainDocument.DocDetailList
        ' N: 4 x 950; E: 2 x 400 less 5 %, VAT 7 % on top; V: 3 x 620 less 60, VAT 7 % inside
        Assert.Equal({0D, 40D, 60D}, lines.Select(Function(l) l.MaterialDiscount))
        ' Worked figures: rice is 4 × 950 = 3800. Fish sauce is 800 − 40 = 760, plus 7 % = 53.2.
        ' Oil is 1860 − 60 = 1800 with VAT taken out, 1800 × 7 / 107. SubTotal is 3800 + 800 +
        ' 1860 = 6460, the discounts total 100, and GrandTotal is 3800 + 813.2 + 1800 = 6413.2.
        Assert.Equal({3800D, 760D, 1800D - 1800D * 7 / 107}, lines.Select(Function(l) l.MaterialNetPrice))
        Assert.Equal({0D, 53.2D, 1800D * 7 / 107}, lines.Select(Function(l) l.MaterialVAT))
        Assert.Equal(lines.Select(Function(l) l.MaterialNetPrice), lines.Select(Function(l) l.ReferenceNetPrice))
        Assert.Equal(lines.Select(Function(l) l.MaterialVAT), lines.Select(Function(l) l.ReferenceProductTax))
        Dim summary As DocSummary_Data = docData.MainDocument.DocSummary
        Assert.Equal(6460D, summary.SubTotal)
        Assert.Equal(100D, summary.Discount)
        Assert.Equal(6413.2D, Math.Round(summary.GrandTotal, 10))
        Assert.Equal(summary.NetPrice + summary.TotalVAT, summary.GrandTotal)

        ' 10 × 10 less 5 with the flag True gives 95. 10 × 10.7 with type 2 gives 107 / 1.07 =
        ' 100. 10 × 10 less 10 with the flag False gives 90.
        Assert.Equal(95D, inv.CalculateMaterialTotalPrice(10, 10, 5, True, 1))
        Assert.Equal(100D, inv.CalculateMaterialTotalPrice(10, 10.7D, 0, False, 2))
        Assert.Equal(90D, inv.CalculateMaterialTotalPrice(10, 10, 10, False, 0))
    End Sub

    <Fact>
    Public Sub ReceiptHeaderAndLinesComeWhole()
        Dim docData As DocumentWithCompareMaterial_Data = NewReceipt(NewPO(2, Rice, CookingOil))
        Dim doc As Document_Data = docData.MainDocument
        Assert.Equal(0, doc.DocumentStatus)
        Assert.Equal("Receive from PO", doc.DocumentTypeName)
        Assert.Equal(10D, doc.DocumentTypeProperty.CanReceiveAmountUpToPercent)
        Assert.Equal({1, 1, 1, 2}, {doc.VendorID, doc.VendorGroupID, doc.VendorGroupShopID, doc.InsertStaffID})
        Assert.Equal(Date.Today, doc.DocumentDate)
        Assert.Equal({"M001", "M003"}, doc.DocDetailList.Select(Function(l) l.MaterialCode))
        Assert.Equal({"bag 25 kg", "case 12"}, doc.DocDetailList.Select(Function(l) l.UnitName))
        ' Small amounts follow the unit: 4 bags of 25 kg make 100, and 3 cases of 12 make 36.
        Assert.Equal({100D, 36D}, doc.DocDetailList.Select(Function(l) l.UnitSmallAmount))
    End Sub

    <Fact>
    Public Sub AMissingReceiptAnswersFalseWithAReason()
        Dim docData As DocumentWithCompareMaterial_Data = Nothing
        ' For an unknown document the reason names the missing ID.
        Assert.False(inv.CompareDocument_LoadDocumentDetail(99999, 1, False, 0, 0, docData, resultText))
        Assert.Contains("99999", resultText)
    End Sub

    ''' <summary>
    ''' A staff with no working receipt still gets True, but found is False. The returned empty
    ''' document has status and vendor IDs of -1, the module's inventory 2, the type name, and no
    ''' lines.
    ''' </summary>
    <Fact>
    Public Sub NoWorkingReceiptGivesTheEmptyStateOfTheModulesInventory()
        Dim staffID As Integer = NewStaff(2)
        Dim other As New POSInventoryPOROModule.POSInventoryPOROModule(New CDBUtil(), cnn, staffID, 2, 1)
        Dim found As Boolean = True
        Dim docData As DocumentWithCompareMaterial_Data = Nothing
        Assert.True(other.CompareDocument_SearchWorkingDocumentForThisStaff(staffID, 2, found, docData, resultText))
        Assert.False(found)
        Assert.Equal({-1, 2, -1, -1}, {docData.MainDocument.DocumentStatus, docData.MainDocument.DocumentShopID, docData.MainDocument.VendorGroupID, docData.MainDocument.VendorID})
        Assert.Equal("Receive from PO", docData.MainDocument.DocumentTypeName)
        Assert.Empty(docData.MainDocument.DocDetailList)
        ' the staff's newest receipt in status 0 or 1 is found
        Dim doc As New Document_Data
        Assert.True(other.NewRODocumentFromPO(2, NewPO(2, Rice), 1, 2, 1, doc, resultText))
        Assert.True(other.CompareDocument_SearchWorkingDocumentForThisStaff(staffID, 2, found, docData, resultText))
        Assert.True(found)
        Assert.Equal(doc.DocumentID, docData.MainDocument.DocumentID)
    End Sub

    <Fact>
    Public Sub LookUpsFollowRoleVendorGroupAndMaterial()
        Dim inventories As New List(Of ListInventory_Data)
        ' Role 2 sees two inventories, and role 3 gets False. Only the module for staff 2 may make
        ' POs.
        Assert.True(inv.ListInventoryName(2, 2, inventories, resultText))
        Assert.Equal({"Main Store", "Kitchen Store"}, inventories.Select(Function(i) i.InventoryName))
        Assert.False(inv.ListInventoryName(3, 2, New List(Of ListInventory_Data), resultText))
        Assert.True(inv.StaffCanPODocument)
        Assert.False(New POSInventoryPOROModule.POSInventoryPOROModule(New CDBUtil(), cnn, 3, 1, 1).StaffCanPODocument)

        Dim vendors As New List(Of ListVendorDetail_Data)
        Assert.True(inv.Vendor_ListVendor(1, 1, vendors, resultText))
        Assert.Equal({"Bangkok Dry Goods", "Siam Fresh Co."}, vendors.Select(Function(v) v.VendorName))
        vendors.Clear()
        ' Vendor group -1 returns True with an empty list.
        Assert.True(inv.Vendor_ListVendor(-1, 1, vendors, resultText))
        Assert.Empty(vendors)

        ' Fish sauce's units come as bottle at 35 and "case 12" at 400, and the case is the
        ' default.
        Dim units As List(Of MaterialUnitForDocDetail_Data) = inv.GetMaterialUnitNameForAddUpdateDocDetail(New Document_Data, 0, 2, False, 1)
        Assert.Equal({"bottle", "case 12"}, units.Select(Function(u) u.UnitLargeName))
        Assert.Equal({35D, 400D}, units.Select(Function(u) u.DefaultPrice))
        Assert.Equal({False, True}, units.Select(Function(u) u.IsDefault))
    End Sub
End Class
