Namespace POSInventoryPOROModule

    ''' <summary>
    ''' A receipt with the compare data of its lines: CompareWithMaterialList(i) belongs to MainDocument.DocDetailList(i).
    ''' A new one is the "no receipt yet" state.
    ''' </summary>
    Public Class DocumentWithCompareMaterial_Data
        ''' <summary>
        ''' Replaced as a whole by CompareDocument_LoadDocumentDetail; a fresh instance has
        ''' DocumentID 0 and status -1.
        ''' </summary>
        Public MainDocument As New Document_Data
        ''' <summary>
        ''' Kept the same length as MainDocument.DocDetailList; a line with no PO line still has an
        ''' all-zero entry here.
        ''' </summary>
        Public CompareWithMaterialList As New List(Of CompareMaterial_Data)
    End Class

    Public Class Document_Data
        Public DocumentID As Integer
        Public DocumentShopID As Integer
        Public DocumentTypeID As Integer
        Public DocumentTypeName As String = ""
        Public DocumentNumber As String = ""
        ''' <summary>
        ''' -1 is outside every real status (0 to 4 and 99), so it marks a document not yet read
        ''' from the database.
        ''' </summary>
        Public DocumentStatus As Integer = -1
        Public DocumentDate As Date
        Public DocumentNote As String = ""
        ''' <summary>
        ''' The id and shop of the purchase order this receipt was made from; together they select
        ''' the PO's lines in POLines.
        ''' </summary>
        Public DocumentRefID As Integer
        Public DocumentRefShopID As Integer
        Public DocumentRefNumber As String = ""
        ''' <summary>
        ''' The PO's status, set on load and updated after approving or closing the PO.
        ''' </summary>
        Public DocumentRefStatus As Integer
        Public VendorID As Integer = -1
        ''' <summary>
        ''' -1 stays when the vendor has no group.
        ''' </summary>
        Public VendorGroupID As Integer = -1
        Public VendorGroupShopID As Integer
        Public InvoiceRef As String = ""
        Public InvoicePODate As Date
        Public InvoicePOTotalPriceBeforeVAT As Decimal
        Public InvoicePOTotalPriceIncludeVAT As Decimal
        Public InsertStaffID As Integer
        Public UpdateStaffID As Integer
        Public ApproveDocStaffID As Integer
        Public CancelStaffID As Integer
        ''' <summary>
        ''' Ordered by DocDetailID when loaded; UpdateDocDetailForRODocument addresses lines by
        ''' their index here.
        ''' </summary>
        Public DocDetailList As New List(Of DocDetail_Data)
        Public DocSummary As New DocSummary_Data
        Public DocumentTypeProperty As New DocumentTypeProperty_Data
    End Class

    Public Class DocDetail_Data
        Public DocDetailID As Integer
        Public MaterialCode As String = ""
        Public MaterialName As String = ""
        Public SupplierMaterialCode As String = ""
        Public UnitID As Integer
        Public UnitName As String = ""
        Public Amount As Decimal
        ''' <summary>
        ''' Amount expressed in the material's small unit, that is Amount times the unit's
        ''' UnitSmallRatio.
        ''' </summary>
        Public UnitSmallAmount As Decimal
        Public PricePerUnit As Decimal
        ''' <summary>
        ''' A nonzero DiscountAmount takes precedence over DiscountPercent when prices are computed.
        ''' </summary>
        Public DiscountAmount As Decimal
        Public DiscountPercent As Decimal
        Public MaterialVATType As Integer
        ''' <summary>
        ''' The next three fields are computed on load from LinePrice, not stored in the database.
        ''' </summary>
        Public MaterialDiscount As Decimal
        Public MaterialNetPrice As Decimal
        Public MaterialVAT As Decimal
        ''' <summary>
        ''' The net price and VAT of the full PO line this receipt line refers to.
        ''' </summary>
        Public ReferenceNetPrice As Decimal
        Public ReferenceProductTax As Decimal
    End Class

    Public Class DocSummary_Data
        Public SubTotal As Decimal
        Public Discount As Decimal
        Public NetPrice As Decimal
        Public TotalVAT As Decimal
        ''' <summary>
        ''' NetPrice plus TotalVAT.
        ''' </summary>
        Public GrandTotal As Decimal
    End Class

    ''' <summary>
    ''' What the PO line of a receipt line ordered (its amount, and in small units) and still awaited before this receipt.
    ''' </summary>
    Public Class CompareMaterial_Data
        Public OriginalDisplayAmount As Decimal
        Public OriginalSmallAmount As Decimal
        Public RequestSmallAmount As Decimal
        ''' <summary>
        ''' UnitSmallAmount repeats RequestSmallAmount; UnitRatio converts small units back into the
        ''' PO line's unit.
        ''' </summary>
        Public MainMaterialData As New CompareMaterialAmount_Data
    End Class

    Public Class CompareMaterialAmount_Data
        Public UnitSmallAmount As Decimal
        ''' <summary>
        ''' Defaults to 1 so that a line without a PO line converts unchanged.
        ''' </summary>
        Public UnitRatio As Decimal = 1
    End Class

    Public Class DocumentTypeProperty_Data
        ''' <summary>
        ''' The integer flags are read straight from documenttype; all are zero when the type row is
        ''' missing.
        ''' </summary>
        Public NewDocumentOnlyFromTemplate As Integer
        Public CanEditDocDetailOnlyAmount As Integer
        Public CanReceiveAmountUpToPercent As Decimal
    End Class

    Public Class ListInventory_Data
        Public InventoryID As Integer
        Public InventoryName As String = ""
    End Class

    Public Class ListVendorGroup_Data
        Public VendorGroupID As Integer
        Public VendorGroupName As String = ""
    End Class

    Public Class ListVendorDetail_Data
        Public VendorID As Integer
        Public VendorName As String = ""
    End Class

    Public Class MaterialUnitForDocDetail_Data
        Public UnitLargeID As Integer
        Public UnitLargeName As String = ""
        Public DefaultPrice As Decimal
        Public IsDefault As Boolean
    End Class

    Public Class ListMaterialDetail_Data
        Public MaterialID As Integer
        Public MaterialName As String = ""
        Public MaterialTaxType As Integer
        ''' <summary>
        ''' Filled by Material_GetMaterialByCode; zero when the PO no longer awaits the material.
        ''' </summary>
        Public AddAmount As Decimal
    End Class

End Namespace
