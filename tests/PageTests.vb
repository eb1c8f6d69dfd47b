Imports System.Text.RegularExpressions

''' <summary>
''' The page's jobs as a clerk does them in a browser, through the site that ./start.sh serves.
''' </summary>
Public Class PageTests

    ''' <summary>A receipt of a new PO made through the page (Action 4); the site is left on it.</summary>
    Private Function NewReceipt(ByVal site As Site, ByVal poID As Integer) As Integer
        ' Action 4 makes a receipt from the PO. The page is expected to redirect to Action 2 with
        ' the new receipt's DocumentID. HttpClient follows redirects, so site.Url holds the final
        ' address. If the id is missing, the failure message shows that address and the page's
        ' msgResponse text.
        site.Open(site.Page("Action=4&DocumentID=" & poID & "&DocumentShopID=1&DocumentStatus=2"))
        ' The trailing "&" keeps the match to shop 1 exactly, since Page appends the staff query
        ' after the caller's values.
        Dim found As Match = Regex.Match(site.Url, "Action=2&DocumentID=(\d+)&DocumentShopID=1&")
        Assert.True(found.Success, site.Url & site.Text("msgResponse"))
        Return CInt(found.Groups(1).Value)
    End Function

    ''' <summary>
    ''' Posts btnSave with the form exactly as the page rendered it, so the receipt keeps the page's
    ''' default dates and values. The site is left on the page that the save returns.
    ''' </summary>
    Private Function SavedReceipt(ByVal site As Site, ByVal poID As Integer) As Integer
        Dim receiptID As Integer = NewReceipt(site, poID)
        site.Click("btnSave")
        Return receiptID
    End Function

    ''' <summary>Open the edit row (Action 3) of the receipt's first line; its DocDetailID.</summary>
    Private Function EditFirstLine(ByVal site As Site, ByVal receiptID As Integer) As Integer
        ' MIN(DocDetailID) is taken as the first line, which holds as long as detail ids grow in
        ' insert order. With NewPO that is the PO's first material, M001 for Rice. CInt throws if
        ' the receipt has no lines, because MIN then returns NULL.
        Dim lineID As Integer = CInt(Scalar("SELECT MIN(DocDetailID) FROM docdetail WHERE documentid=@p0 AND shopid=1", receiptID))
        site.Open(site.Page("Action=3&ModeEdit=1&DocDetailID=" & lineID & "&DocumentID=" & receiptID & "&DocumentShopID=1"))
        Return lineID
    End Function

    ''' <summary>The cells of the row of this material.</summary>
    Private Function RowCells(ByVal html As String, ByVal materialCode As String) As String()
        ' Finds the first row0/row1 table row that contains a cell whose whole text is the code.
        ' The tempered (?:(?!</tr>).)* keeps the match inside one row, and Singleline lets it span
        ' lines. With no such row, Groups(1) is empty and the result is an empty array, which
        ' TickedLinesAreDeleted relies on.
        Dim row As String = Regex.Match(html, "<tr class=""row[01]""[^>]*>((?:(?!</tr>).)*>" & materialCode & "<(?:(?!</tr>).)*)</tr>", RegexOptions.Singleline).Groups(1).Value
        ' Input tags are stripped from each cell and img tags are kept. So a checkbox cell reads
        ' "", while the status image cell still shows its img markup. A full row gives 14 cells.
        Return Regex.Matches(row, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match).Select(Function(m) Regex.Replace(m.Groups(1).Value, "<input[^>]*>", "").Trim()).ToArray()
    End Function

    <Fact>
    Public Sub WithNoReceiptThePageRendersInBothLanguages()
        ' Both Site objects sign in as the same staff, each with its own cookie container. The
        ' second one asks for LangID 2 with the default role 2.
        Dim staffID As Integer = NewStaff(2)
        Dim english As New Site(staffID)
        Assert.Equal("New Receipt", english.Text("btnCreateDocument"))
        Assert.Equal("-", english.Text("lbDocumentStatus"))
        Assert.Equal("Receive from PO", english.Text("lt"))
        Assert.Contains(">January</option>", english.Html)
        ' Only the language differs from the English site above, so these Thai assertions test the
        ' page's text lookup by LangID.
        Dim thai As New Site(staffID, 2)
        Assert.Equal("สร้างใบรับสินค้า", thai.Text("btnCreateDocument"))
        Assert.Equal("ชื่อสินค้า", thai.Text("lh2"))
        Assert.Equal("รวมทั้งสิ้น", thai.Text("lf5"))
        Assert.Contains("ต้องการบันทึกเอกสารนี้?", thai.Html)
        Assert.Contains(">มกราคม</option>", thai.Html)
        ' with no working receipt the PO search window opens
        Assert.Contains("window.open('SearchDocument.aspx?RequestFormID=ReceiveFromPO_New&DocumentTypeID=2&DocumentID=0&DocumentShopID=1&" & thai.Query & "&ROPOAction=1'", thai.Html)
        ' a staff whose role may not make receipts
        Assert.Matches("<button[^>]*id=""btnCreateDocument""[^>]*disabled=""disabled""", New Site(NewStaff(3), 1, 3).Html)
    End Sub

    <Fact>
    Public Sub AVisitorWithoutSignInOrStaffIsSentToLogOut()
        ' A bare HttpClient with no sign-in cookie. Because redirects are followed,
        ' RequestMessage.RequestUri is the page where the request ended, not the page first asked
        ' for.
        Dim stranger As New Net.Http.HttpClient With {.BaseAddress = New Uri(ConfigurationManager.AppSettings("SiteUrl"))}
        Dim site As New Site(2)
        ' The address carries a full, correct query, so the redirect here comes from the missing
        ' sign-in alone.
        Assert.EndsWith("/logout.aspx", stranger.GetAsync(site.Page("")).Result.RequestMessage.RequestUri.AbsolutePath)
        For Each missing As String In {"LangID", "StaffID", "StaffRoleID"}
            ' Removes one "Name=digits" pair and its trailing "&". For example, dropping StaffID
            ' turns "LangID=1&StaffID=2&StaffRoleID=2&InvenID=1" into
            ' "LangID=1&StaffRoleID=2&InvenID=1". The pattern "StaffID=" cannot match inside
            ' "StaffRoleID".
            site.Open("/Inventory/ReceiveFromPO_New.aspx?" & Regex.Replace(site.Query, missing & "=\d+&?", ""))
            Assert.EndsWith("/logout.aspx", site.Url)
        Next
        ' another staff's or role's values in the address
        For Each other As String In {site.Query.Replace("&StaffID=2&", "&StaffID=1&"), site.Query.Replace("StaffRoleID=2", "StaffRoleID=1")}
            ' The cookie was issued for staff 2 in role 2. An address naming staff 1 or role 1
            ' must therefore not be honoured. The first Replace includes both ampersands so that
            ' it leaves StaffRoleID alone.
            site.Open("/Inventory/ReceiveFromPO_New.aspx?" & other)
            Assert.EndsWith("/logout.aspx", site.Url)
        Next
    End Sub

    <Fact>
    Public Sub AReceiptIsMadeFromAPO()
        Dim site As New Site(NewStaff(2))
        ' Status 2 is a PO that the page accepts for receiving; the refused case below uses status
        ' 4.
        Dim poID As Integer = NewPO(2, Rice, FishSauce, CookingOil)
        NewReceipt(site, poID)
        Assert.Equal("Not saved", site.Text("lbDocumentStatus"))
        Assert.Equal(CStr(poID), site.Text("lbDocumentRef"))
        ' The CookingOil line: row 3, the tick image, code, name, 3 cases ordered and 3 to
        ' receive, unit "case 12", price 620, discount 60, VAT mark. The line total is 3 × 620 −
        ' 60 = 1,800.00. Take(13) skips the fourteenth cell.
        Assert.Equal({"3", "<img src=""../Images/checkbl.gif"" />", "M003", "BD-OIL1", "Cooking Oil", "3.00", "3.00", "case 12", "620.00", "60.00", "V", "1,800.00", "1,800.00"}, RowCells(site.Html, "M003").Take(13))
        ' The vendor dropdown preselects vendor 1, the VendorID that NewPO writes.
        Assert.Contains("selected=""selected"" value=""1"">Siam Fresh Co.", site.Html)
        ' Action 6 does the same
        site.Open(site.Page("Action=6&DocumentID=" & NewPO(2, FishSauce) & "&DocumentShopID=1&DocumentStatus=2"))
        Assert.Contains("Action=2&DocumentID=", site.Url)
        ' Integer division by 14 equals 1 only when the FishSauce row has between 14 and 27 cells,
        ' so one full row was rendered.
        Assert.Equal(1, RowCells(site.Html, "M002").Length \ 14)
        ' a finished PO is refused, and the reason shown
        site.Open(site.Page("Action=4&DocumentID=" & NewPO(4, Rice) & "&DocumentShopID=1&DocumentStatus=4"))
        Assert.Contains("approved or partly received", site.Text("msgResponse"))
    End Sub

    <Fact>
    Public Sub SavingMakesTheReceiptWorking()
        Dim site As New Site(NewStaff(2))
        Dim receiptID As Integer = NewReceipt(site, NewPO(2, Rice, FishSauce))
        Dim invoiceDate As Date = Date.Today.AddDays(-2)
        ' a receipt date that does not exist is refused with an alert
        site.Click("btnSave", "RdoDocs_DdlDay", "31", "RdoDocs_DdlMonth", "2", "RdoDocs_DdlYear", CStr(Date.Today.Year))
        Assert.Contains("alert('!! ตรวจสอบการเลือกวันที่รับใหม่อีกครั้ง')", site.Html)
        Assert.Equal(0, DocumentStatus(receiptID))
        ' The RdoDues fields carry the invoice date, two days ago. The RdoDocs fields carry the
        ' receipt date, one day later. The line after this checks that DocumentDate stores the
        ' RdoDocs date.
        site.Click("btnSave", "txtNote", "Two boxes dented", "txtSuppliceInvoiceRef", "INV-501", "txtBeforVAT", "4,560.00", "txtIncludeVAT", "4,613.20", "txtDeliveryOther", "25.50",
                   "RdoDues_DdlDay", CStr(invoiceDate.Day), "RdoDues_DdlMonth", CStr(invoiceDate.Month), "RdoDues_DdlYear", CStr(invoiceDate.Year),
                   "RdoDocs_DdlDay", CStr(invoiceDate.AddDays(1).Day), "RdoDocs_DdlMonth", CStr(invoiceDate.AddDays(1).Month), "RdoDocs_DdlYear", CStr(invoiceDate.AddDays(1).Year))
        Assert.Contains("Action=2&DocumentID=" & receiptID, site.Url)
        Assert.Equal(invoiceDate.AddDays(1), CDate(Scalar("SELECT DocumentDate FROM document WHERE documentid=@p0 AND shopid=1", receiptID)))
        Assert.Equal({"Working", "Two boxes dented", "INV-501", "4,560.00", "4,613.20", "25.50"},
                     {site.Text("lbDocumentStatus"), site.Text("txtNote").Trim(), Regex.Match(site.Html, "value=""([^""]*)"" name=""txtSuppliceInvoiceRef""").Groups(1).Value,
                      Regex.Match(site.Html, "value=""([^""]*)"" name=""txtBeforVAT""").Groups(1).Value, Regex.Match(site.Html, "value=""([^""]*)"" name=""txtIncludeVAT""").Groups(1).Value,
                      Regex.Match(site.Html, "value=""([^""]*)"" name=""txtDeliveryOther""").Groups(1).Value})
        ' A first receipt from a PO stores 1 in both columns. The second receipt in
        ' APartlyReceivedPOShowsWhatCameBeforeAndIsClosed stores issmallunit 2.
        Assert.Equal({1L, 1L}, {CLng(Scalar("SELECT issmallunit FROM document WHERE documentid=@p0 AND shopid=1", receiptID)), CLng(Scalar("SELECT DocumentHeader FROM document WHERE documentid=@p0 AND shopid=1", receiptID))})
        Assert.Equal(invoiceDate, CDate(Scalar("SELECT InvoicePODate FROM document WHERE documentid=@p0 AND shopid=1", receiptID)))
        ' 4,600.00 equals 4 × 950 + 2 × 400, the two lines' amounts times their prices. The grand
        ' total, by contrast, repeats the typed txtIncludeVAT value.
        Assert.Equal("4,600.00", site.Text("lbSubTotal"))
        Assert.Equal("4,613.20", site.Text("lbGrandTotal"))
        Assert.Contains("Created by: </span><span>Test  Staff", site.Html)
        ' an invoice date after today is refused with an alert
        Dim tomorrow As Date = Date.Today.AddDays(1)
        ' Only the invoice date is moved to tomorrow. The note is changed as well so that the
        ' unchanged remark in the database proves the whole save was refused.
        site.Click("btnSave", "txtNote", "Changed", "RdoDues_DdlDay", CStr(tomorrow.Day), "RdoDues_DdlMonth", CStr(tomorrow.Month), "RdoDues_DdlYear", CStr(tomorrow.Year))
        Assert.Contains("alert('!! ตรวจสอบการเลือก InvoiceDate", site.Html)
        Assert.Equal("Two boxes dented", Scalar("SELECT remark FROM document WHERE documentid=@p0 AND shopid=1", receiptID))
    End Sub

    <Fact>
    Public Sub ALineIsEditedWithinWhatMayBeReceived()
        Dim site As New Site(NewStaff(2))
        Dim receiptID As Integer = SavedReceipt(site, NewPO(2, Rice, FishSauce))
        Dim lineID As Integer = EditFirstLine(site, receiptID)
        Assert.Equal("M001", site.Text("lbCode"))
        ' The edit row's save button disables itself on click before posting back, which prevents
        ' a double submit.
        Assert.Contains("onclick=""this.disabled=true;__doPostBack(&#39;btnSaveMaterial&#39;", site.Html)
        ' up to 10 % more than the PO awaits
        site.Click("btnSaveMaterial", "txtAmount", "4.50")
        Assert.Contains("10.00 %", site.Html)
        site.Click("btnSaveMaterial", "txtAmount", "3.00")
        Assert.Contains("Action=2&DocumentID=" & receiptID, site.Url)
        ' UnitSmallAmount follows the new amount: 3 bags × 25 kg = 75.
        Assert.Equal({3D, 75D}, {CDec(Scalar("SELECT Amount FROM docdetail WHERE DocDetailID=@p0", lineID)), CDec(Scalar("SELECT UnitSmallAmount FROM docdetail WHERE DocDetailID=@p0", lineID))})
        Assert.Contains("style=""color:red;""", site.Html)
        ' Cell 1 is the status image. The edited line now differs from the PO and shows a cross,
        ' while the untouched FishSauce line keeps the tick.
        Assert.Contains("crossbl.gif", RowCells(site.Html, "M001")(1))
        Assert.Contains("checkbl.gif", RowCells(site.Html, "M002")(1))
        ' cancelling an edit goes back to the receipt
        EditFirstLine(site, receiptID)
        site.Click("btnCancelMaterial")
        Assert.Contains("Action=2&DocumentID=" & receiptID & "&DocumentShopID=1&", site.Url)
        ' with no more than the PO allowed, an edit within it is still saved
        Execute("UPDATE documenttype SET CanReceiveAmountUpToPercent=0 WHERE DocumentTypeID=2")
        Try
            EditFirstLine(site, receiptID)
            ' 2.00 is below the 4 the PO awaits, so even a 0 % limit allows it.
            site.Click("btnSaveMaterial", "txtAmount", "2.00")
            Assert.Equal(2D, CDec(Scalar("SELECT Amount FROM docdetail WHERE DocDetailID=@p0", lineID)))
        Finally
            Execute("UPDATE documenttype SET CanReceiveAmountUpToPercent=10 WHERE DocumentTypeID=2")
        End Try
    End Sub

    <Fact>
    Public Sub AMaterialIsLookedUpByCodeInTheEditRow()
        Dim site As New Site(NewStaff(2))
        Dim receiptID As Integer = SavedReceipt(site, NewPO(2, Rice, CookingOil))
        EditFirstLine(site, receiptID)
        ' Targeting txtCode posts back as the text box's change would, with the new code in the
        ' field.
        site.Click("txtCode", "txtCode", "M003")
        Assert.Equal("Cooking Oil", site.Text("lbMaterialName"))
        ' The material's units are listed bottle first, then "case 12", and the page shows the
        ' price for the selected bottle unit.
        Assert.Matches("<option selected=""selected"" value=""3"">bottle</option>\s*<option value=""4"">case 12</option>", site.Html)
        Assert.Contains("value=""55.00"" name=""txtPricePerUnit""", site.Html)
        Assert.DoesNotMatch("<button[^>]*id=""btnSaveMaterial""[^>]*disabled=""disabled""", site.Html)
        ' An unknown code clears the lookup to "No Data" and disables saving, so no line can be
        ' stored without a material.
        site.Click("txtCode", "txtCode", "NOPE")
        Assert.Equal("No Data", site.Text("lbMaterialName"))
        Assert.Matches("<button[^>]*id=""btnSaveMaterial""[^>]*disabled=""disabled""", site.Html)
    End Sub

    <Fact>
    Public Sub TheVendorListFollowsTheVendorGroup()
        Dim site As New Site(NewStaff(2))
        NewReceipt(site, NewPO(2, Rice))
        ' Choosing group 2 reloads the vendor list: the -1 placeholder, then the one vendor of
        ' that group.
        site.Click("ddlVendorGroup", "ddlVendorGroup", "2")
        Assert.Matches("name=""ddlVendor""[^>]*>\s*<option [^>]*value=""-1"">-- Select --</option>\s*<option value=""3"">Thai Pack Ltd.</option>\s*</select>", site.Html)
    End Sub

    <Fact>
    Public Sub SearchNewAndPrintOpenTheirWindowsWithTheReceipt()
        Dim site As New Site(NewStaff(2))
        Dim receiptID As Integer = SavedReceipt(site, NewPO(2, Rice))
        ' The receipt's ids followed by the staff query, as each window address is expected to
        ' carry them.
        Dim ids As String = "DocumentID=" & receiptID & "&DocumentShopID=1&" & site.Query
        site.Click("btnSeachDocument")
        Assert.Contains("window.open('SearchDocument.aspx?RequestFormID=ReceiveFromPO_New&DocumentTypeID=2&" & ids & "&ROPOAction=2'", site.Html)
        site.Click("btnCreateDocument")
        Assert.Contains("window.open('SearchDocument.aspx?RequestFormID=ReceiveFromPO_New&DocumentTypeID=2&" & ids & "&ROPOAction=1'", site.Html)
        site.Click("btnPrint")
        Assert.Contains("window.open('Report/CRReportReceivePurchase_Sysaria.aspx?" & ids & "&ROPOAction=1'", site.Html)
    End Sub

    <Fact>
    Public Sub TickedLinesAreDeleted()
        Dim site As New Site(NewStaff(2))
        Dim receiptID As Integer = NewReceipt(site, NewPO(2, Rice, FishSauce, CookingOil))
        Dim lineIDs As DataTable = Nothing
        Using cnn = New CDBUtil().EstablishConnection()
            ' Line ids in insert order, so rows 0, 1 and 2 are Rice, FishSauce and CookingOil.
            lineIDs = New CDBUtil().List("SELECT DocDetailID FROM docdetail WHERE documentid=@p0 AND shopid=1 ORDER BY DocDetailID", cnn, receiptID)
        End Using
        Assert.Contains("name=""chk"" value=""" & CStr(lineIDs.Rows(0)(0)) & """", site.Html)
        ' "chk" is given twice, and Click posts both values. The first and third lines are ticked,
        ' leaving only FishSauce.
        site.Click("btnDelete", "chk", CStr(lineIDs.Rows(0)(0)), "chk", CStr(lineIDs.Rows(2)(0)))
        Assert.Equal(1L, Scalar("SELECT COUNT(*) FROM docdetail WHERE documentid=@p0 AND shopid=1", receiptID))
        ' The Rice row is gone, so RowCells finds no row and returns an empty array.
        Assert.Equal(0, RowCells(site.Html, "M001").Length)
        Assert.Equal(14, RowCells(site.Html, "M002").Length)
    End Sub

    <Fact>
    Public Sub ASavedReceiptIsApproved()
        Dim site As New Site(NewStaff(2))
        Dim poID As Integer = NewPO(2, Rice)
        Dim receiptID As Integer = SavedReceipt(site, poID)
        Assert.Contains("confirm(&#39;Approve this receipt?&#39;)", site.Html)
        site.Click("btnAppove")
        Assert.Contains("Action=2&DocumentID=" & receiptID, site.Url)
        ' Rice was the PO's only line and it was received in full, so the receipt becomes 2 and
        ' the PO 4.
        Assert.Equal({2, 4}, {DocumentStatus(receiptID), DocumentStatus(poID)})
        Assert.Equal("Approved", site.Text("lbDocumentStatus"))
        ' a receipt dated after today is refused, with the reason
        Dim tomorrow As Date = Date.Today.AddDays(1)
        receiptID = NewReceipt(site, NewPO(2, Rice))
        ' The save with tomorrow's receipt date goes through, leaving status 1. Only the approval
        ' is refused.
        site.Click("btnSave", "RdoDocs_DdlDay", CStr(tomorrow.Day), "RdoDocs_DdlMonth", CStr(tomorrow.Month), "RdoDocs_DdlYear", CStr(tomorrow.Year))
        site.Click("btnAppove")
        Assert.Contains("after today", site.Text("msgResponse"))
        Assert.Equal(1, DocumentStatus(receiptID))
    End Sub

    <Fact>
    Public Sub AReceiptIsCancelled()
        Dim site As New Site(NewStaff(2))
        Dim receiptID As Integer = SavedReceipt(site, NewPO(2, Rice))
        Assert.Contains("confirm(&#39;Cancel this receipt?&#39;)", site.Html)
        site.Click("btnCancelDocment")
        Assert.Equal(99, DocumentStatus(receiptID))
        Assert.Equal("Cancelled", site.Text("lbDocumentStatus"))
        Assert.Contains("Cancel by: </span><span>Test  Staff", site.Html)
    End Sub

    <Fact>
    Public Sub ComingBackCancelsANeverSavedReceiptAndShowsASavedOne()
        Dim staffID As Integer = NewStaff(2)
        Dim site As New Site(staffID)
        Dim receiptID As Integer = NewReceipt(site, NewPO(2, Rice))
        ' Opening the page without an Action cancels the receipt that was never saved, setting
        ' status 99.
        site.Open(site.Page(""))
        Assert.Equal(99, DocumentStatus(receiptID))
        receiptID = SavedReceipt(site, NewPO(2, Rice))
        ' A saved receipt is instead reloaded as the working one, and its id is kept in
        ' hdfDocumentID.
        site.Open(site.Page(""))
        Assert.Equal("Working", site.Text("lbDocumentStatus"))
        Assert.Contains("name=""hdfDocumentID"" value=""" & receiptID & """", site.Html)
    End Sub

    <Fact>
    Public Sub APartlyReceivedPOShowsWhatCameBeforeAndIsClosed()
        Dim site As New Site(NewStaff(2))
        Dim poID As Integer = NewPO(2, Rice, FishSauce, CookingOil)
        Dim firstID As Integer = SavedReceipt(site, poID)
        ' Each line becomes 1 unit while UnitSmallAmount keeps the per-unit size, so Rice 100
        ' becomes 25. Approving this receipt then leaves the PO partly received, status 3.
        Execute("UPDATE docdetail SET UnitSmallAmount=UnitSmallAmount/Amount, Amount=1 WHERE documentid=@p0 AND shopid=1", firstID)
        site.Click("btnAppove")
        Assert.Equal(3, DocumentStatus(poID))

        Dim receiptID As Integer = SavedReceipt(site, poID)
        Assert.Equal(2L, Scalar("SELECT issmallunit FROM document WHERE documentid=@p0 AND shopid=1", receiptID))
        ' ordered, came before, then what comes now: before and after the edit row alike
        Dim shown As String() = RowCells(site.Html, "M003")
        ' Cells 5, 6 and 7 of CookingOil: 3.00 ordered, 1 received before, and 2.00 now, which is
        ' 3 − 1.
        Assert.Equal({"3.00", "1", "2.00"}, {shown(5), shown(6), shown(7)})
        EditFirstLine(site, receiptID)
        ' The edit row opens on Rice, and every other row must render its cells unchanged. The
        ' number and image cells are skipped.
        Assert.Equal(shown.Skip(2), RowCells(site.Html, "M003").Skip(2))
        Assert.Equal({"4.00", "1.00"}, {site.Text("lbOriginalPOAmount"), site.Text("lbPOAmount")})

        ' closing the PO writes the reason into its remark
        site.Open(site.Page("Action=2&DocumentID=" & receiptID & "&DocumentShopID=1"))
        Assert.DoesNotContain("id=""btnFinishDocument"" style=""display:none;""", site.Html)
        ' The target is empty and btnFinishDocument is posted by name and value, as a submit
        ' button is. With an empty note an alert is shown and the PO stays at 3.
        site.Click("", "txtNote", "", "btnFinishDocument", "Close PO")
        Assert.Contains("alert('กรุณาระบบหมายเหตุในการปิด PO')", site.Html)
        Assert.Equal(3, DocumentStatus(poID))
        ' With a reason given, the PO is closed (status 4) and the note is added to its remark.
        site.Click("", "txtNote", "Supplier out of stock", "btnFinishDocument", "Close PO")
        Assert.Equal(4, DocumentStatus(poID))
        Assert.Contains("Supplier out of stock", CStr(Scalar("SELECT remark FROM document WHERE documentid=@p0 AND shopid=1", poID)))
    End Sub
End Class
