''' <summary>
''' What the page's buttons do to receipts and purchase orders.
''' </summary>
Public Class ActionTests
    Inherits ModuleTest

    ''' <summary>
    ''' Statuses 1, 4 and 99 are each refused with the same message, while 2 and 3 are accepted
    ''' elsewhere in these tests. An unknown PO ID gets its own message, and a PO with nothing left
    ''' to receive is refused even when its status is allowed.
    ''' </summary>
    <Fact>
    Public Sub OnlyAnApprovedOrPartlyReceivedPOWithSomethingLeftIsReceived()
        Dim doc As New Document_Data
        For Each status As Integer In {1, 4, 99}
            Assert.False(inv.NewRODocumentFromPO(2, NewPO(status, Rice), 1, 2, 1, doc, resultText))
            Assert.Contains("approved or partly received", resultText)
        Next
        Assert.False(inv.NewRODocumentFromPO(2, 99999, 1, 2, 1, doc, resultText))
        Assert.Contains("No purchase order", resultText)
        ' a PO received in full, yet still marked partly received
        Dim poID As Integer = NewPO(2, Rice)
        Approve(NewReceipt(poID))
        ' The PO is forced back to status 3 after its only line was fully received, so the refusal
        ' must come from the awaited amounts and not from the status.
        Execute("UPDATE document SET documentstatus=3 WHERE documentid=@p0 AND shopid=1", poID)
        Assert.False(inv.NewRODocumentFromPO(2, poID, 1, 3, 1, doc, resultText))
        Assert.Contains("Nothing", resultText)
        ' After a refusal the passed document keeps DocumentID 0, so no receipt is handed back.
        Assert.Equal(0, doc.DocumentID)
    End Sub

    ''' <summary>
    ''' The first receipt loses its second line before approval, so only the rice line counts as
    ''' received. The next receipt must carry just the fish sauce line, with its PO amount, small
    ''' amount, price, discount and VAT type.
    ''' </summary>
    <Fact>
    Public Sub ANewReceiptTakesEveryPOLineStillAwaited()
        Dim poID As Integer = NewPO(2, Rice, FishSauce)
        Dim first As DocumentWithCompareMaterial_Data = NewReceipt(poID)
        Assert.True(inv.DeleteDocDetail({first.MainDocument.DocDetailList(1).DocDetailID}, first.MainDocument, resultText))
        Approve(first)
        Dim second As Document_Data = NewReceipt(poID).MainDocument
        Assert.Equal({"M002"}, second.DocDetailList.Select(Function(l) l.MaterialCode))
        Assert.Equal({2D, 24D, 400D, 5D, 1D}, {second.DocDetailList(0).Amount, second.DocDetailList(0).UnitSmallAmount, second.DocDetailList(0).PricePerUnit, second.DocDetailList(0).DiscountPercent, CDec(second.DocDetailList(0).MaterialVATType)})
        ' A new receipt starts in status 0, and its reference status follows the PO, which is 3
        ' after the partial approval. Its number is one more than the previous receipt's.
        Assert.Equal({0, 3}, {second.DocumentStatus, second.DocumentRefStatus})
        Assert.Equal(first.MainDocument.DocumentNumber + 1, CInt(second.DocumentNumber))
    End Sub

    ''' <summary>
    ''' Saving sets status 1 and records the acting staff as updater. A Nothing invoice date is
    ''' stored as database NULL and read back as Nothing, and a later save with a real date replaces
    ''' it.
    ''' </summary>
    <Fact>
    Public Sub SavingStoresTheHeaderAndInvoice()
        Dim doc As Document_Data = NewReceipt(NewPO(2, Rice)).MainDocument
        Assert.True(inv.SaveROFromPODocumentDataIntoDB(doc, Date.Today.AddDays(-1), "Late truck", "INV-1", resultText))
        Assert.True(inv.SaveInvoicePODataForRODocumentIntoDB(doc, Nothing, 100, 107, resultText))
        Dim saved As Document_Data = Load(doc.DocumentID).MainDocument
        Assert.Equal({1, 2}, {saved.DocumentStatus, saved.UpdateStaffID})
        Assert.Equal({"Late truck", "INV-1"}, {saved.DocumentNote, saved.InvoiceRef})
        Assert.Equal(Date.Today.AddDays(-1), saved.DocumentDate)
        Assert.Equal(Nothing, saved.InvoicePODate)
        Assert.True(IsDBNull(Scalar("SELECT InvoicePODate FROM document WHERE documentid=@p0 AND shopid=1", doc.DocumentID)))
        Assert.Equal({100D, 107D}, {saved.InvoicePOTotalPriceBeforeVAT, saved.InvoicePOTotalPriceIncludeVAT})
        Assert.True(inv.SaveInvoicePODataForRODocumentIntoDB(doc, Date.Today, 0, 0, resultText))
        Assert.Equal(Date.Today, Load(doc.DocumentID).MainDocument.InvoicePODate)
    End Sub

    ''' <summary>
    ''' After the update the first line holds 5 bottles, which is 5 small units. The added line
    ''' holds 1 "case 12", which is 12 small units, so each small amount is the amount times the
    ''' units in its unit. A line index past the end is refused.
    ''' </summary>
    <Fact>
    Public Sub LinesChangeWhileWorkingAndSmallAmountsFollowTheUnit()
        Dim doc As Document_Data = NewReceipt(NewPO(2, FishSauce)).MainDocument
        Assert.True(inv.UpdateDocDetailForRODocument(doc, 0, 2, 5, 3, 35, 0, 0, 1, resultText))
        Assert.True(inv.AddDocDetailForRODocument(doc, 2, 1, 4, 400, 0, 0, 1, resultText))
        Dim lines As List(Of DocDetail_Data) = Load(doc.DocumentID).MainDocument.DocDetailList
        Assert.Equal({5D, 1D}, lines.Select(Function(l) l.Amount))
        Assert.Equal({5D, 12D}, lines.Select(Function(l) l.UnitSmallAmount))
        Assert.Equal({"bottle", "case 12"}, lines.Select(Function(l) l.UnitName))
        Assert.False(inv.UpdateDocDetailForRODocument(doc, 5, 2, 1, 3, 35, 0, 0, 1, resultText))
        Assert.Contains("no such line", resultText)
    End Sub

    ''' <summary>
    ''' Once the receipt is approved (status 2), every edit, save, cancel and second approval is
    ''' refused, and the stored status and both lines stay unchanged.
    ''' </summary>
    <Fact>
    Public Sub AnApprovedReceiptRefusesEditsSavingAndCancelling()
        Dim docData As DocumentWithCompareMaterial_Data = NewReceipt(NewPO(2, Rice, FishSauce))
        Approve(docData)
        Dim doc As Document_Data = docData.MainDocument
        Assert.False(inv.AddDocDetailForRODocument(doc, 1, 1, 1, 40, 0, 0, 0, resultText))
        Assert.Contains("neither approved nor cancelled", resultText)
        Assert.False(inv.UpdateDocDetailForRODocument(doc, 0, 1, 1, 2, 950, 0, 0, 0, resultText))
        Assert.False(inv.DeleteDocDetail({doc.DocDetailList(0).DocDetailID}, doc, resultText))
        Assert.False(inv.SaveROFromPODocumentDataIntoDB(doc, Date.Today, "", "", resultText))
        Assert.False(inv.CancelDocument(doc, resultText))
        Assert.False(inv.ApproveROFromPODocumentData(doc, Date.Today, resultText))
        Assert.Equal(2, DocumentStatus(doc.DocumentID))
        Assert.Equal(2, Load(doc.DocumentID).MainDocument.DocDetailList.Count)
    End Sub

    ''' <summary>
    ''' Cancelling sets status 99 and CancelStaffID on the in-memory document as well as in the
    ''' database. A cancelled receipt can then be neither cancelled again nor approved.
    ''' </summary>
    <Fact>
    Public Sub CancellingAWorkingReceipt()
        Dim doc As Document_Data = NewReceipt(NewPO(2, Rice)).MainDocument
        Assert.True(inv.CancelDocument(doc, resultText))
        Assert.Equal({99, 2}, {doc.DocumentStatus, doc.CancelStaffID})
        Assert.Equal(99, DocumentStatus(doc.DocumentID))
        Assert.False(inv.CancelDocument(doc, resultText))
        Assert.False(inv.ApproveROFromPODocumentData(doc, Date.Today, resultText))
    End Sub

    ''' <summary>
    ''' Rice is ordered as 4. The first receipt is cut to 1 and approved, which puts the PO at 3.
    ''' The next receipt awaits the remaining 3, and approving it brings the PO to 4.
    ''' </summary>
    <Fact>
    Public Sub ApprovingAPartialThenTheFullDeliveryGivesThreeThenFour()
        Dim poID As Integer = NewPO(2, Rice, FishSauce)
        Dim first As DocumentWithCompareMaterial_Data = NewReceipt(poID)
        Assert.True(inv.UpdateDocDetailForRODocument(first.MainDocument, 0, 1, 1, 2, 950, 0, 0, 0, resultText))
        ' An edited receipt that has not been saved cannot be approved; the message asks for a
        ' save first.
        Assert.False(inv.ApproveROFromPODocumentData(first.MainDocument, Date.Today, resultText))
        Assert.Contains("saved", resultText)
        Approve(first)
        Assert.Equal({2, 3}, {DocumentStatus(first.MainDocument.DocumentID), DocumentStatus(poID)})
        Assert.Equal(2, first.MainDocument.ApproveDocStaffID)
        Dim second As DocumentWithCompareMaterial_Data = NewReceipt(poID)
        Assert.Equal({3D}, second.MainDocument.DocDetailList.Select(Function(l) l.Amount))
        Approve(second)
        Assert.Equal(4, DocumentStatus(poID))
        Assert.Equal(4, second.MainDocument.DocumentRefStatus)
    End Sub

    ''' <summary>
    ''' A date after today is refused. A past date passes and comes back unchanged through the ByRef
    ''' newDate.
    ''' </summary>
    <Fact>
    Public Sub AReceiptDatedAfterTodayIsNotApproved()
        Dim doc As Document_Data = NewReceipt(NewPO(2, Rice)).MainDocument
        Dim newDate As Date
        doc.DocumentDate = Date.Today.AddDays(1)
        Assert.False(inv.Document_CheckValidDateForApproveDocument(doc, newDate, resultText))
        Assert.Contains("after today", resultText)
        doc.DocumentDate = Date.Today.AddDays(-3)
        Assert.True(inv.Document_CheckValidDateForApproveDocument(doc, newDate, resultText))
        Assert.Equal(Date.Today.AddDays(-3), newDate)
    End Sub

    ''' <summary>
    ''' Closing the PO from a receipt sets it to status 4 even though both lines are still awaited.
    ''' A second close is refused as already closed, and no new receipt can be started from that PO.
    ''' </summary>
    <Fact>
    Public Sub ClosingThePOOfAReceipt()
        Dim poID As Integer = NewPO(2, Rice, FishSauce)
        Dim doc As Document_Data = NewReceipt(poID).MainDocument
        Assert.True(inv.FinishPODocumentDataFromRO(doc, resultText))
        Assert.Equal(4, DocumentStatus(poID))
        Assert.False(inv.FinishPODocumentDataFromRO(doc, resultText))
        Assert.Contains("closed", resultText)
        Dim doc2 As New Document_Data
        Assert.False(inv.NewRODocumentFromPO(2, poID, 1, 4, 1, doc2, resultText))
    End Sub
End Class
