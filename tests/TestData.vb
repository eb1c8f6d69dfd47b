Imports MySql.Data.MySqlClient

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Rows of the tests' own, made in the database that ./start.sh loads.
''' </summary>
Public Module TestData

    Public Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using cnn As MySqlConnection = New CDBUtil().EstablishConnection()
            Dim dt As DataTable = New CDBUtil().List(sql, cnn, values)
            Return If(dt.Rows.Count > 0, dt.Rows(0)(0), Nothing)
        End Using
    End Function

    Public Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Using cnn As MySqlConnection = New CDBUtil().EstablishConnection()
            Call New CDBUtil().sqlExecute(sql, cnn, values)
        End Using
    End Sub

    Public Function NewStaff(ByVal staffRoleID As Integer) As Integer
        Dim staffID As Integer = CInt(Scalar("SELECT MAX(StaffID)+1 FROM staffs"))
        Execute("INSERT INTO staffs (StaffID, StaffRoleID, StaffFirstName, StaffLastName) VALUES (@p0, @p1, 'Test', @p2)", staffID, staffRoleID, "Staff" & staffID)
        Return staffID
    End Function

    ''' <summary>
    ''' A PO of inventory 1; each line is {materialID, unitID, amount, small units per unit, price, discount amount, discount percent, VAT type}.
    ''' </summary>
    Public Function NewPO(ByVal status As Integer, ByVal ParamArray lines()() As Decimal) As Integer
        Dim poID As Integer = CInt(Scalar("SELECT MAX(documentid)+1 FROM document WHERE shopid=1"))
        Execute("INSERT INTO document (documentid, shopid, documenttypeid, DocumentNumber, DocumentDate, documentstatus, VendorID, remark) VALUES (@p0, 1, 1, @p0, @p1, @p2, 1, 'Test PO')", poID, Date.Today, status)
        For Each line As Decimal() In lines
            Execute("INSERT INTO docdetail (documentid, shopid, MaterialID, UnitLargeID, Amount, UnitSmallAmount, PricePerUnit, DiscountAmount, DiscountPercent, VATType) VALUES (@p0, 1, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                    poID, line(0), line(1), line(2), line(2) * line(3), line(4), line(5), line(6), line(7))
        Next
        Return poID
    End Function

    ''' <summary>Rice: 4 bags of 25 kg, no VAT.</summary>
    Public ReadOnly Rice As Decimal() = {1, 2, 4, 25, 950, 0, 0, 0}
    ''' <summary>Fish sauce: 2 cases of 12, 5 % off, VAT excluded.</summary>
    Public ReadOnly FishSauce As Decimal() = {2, 4, 2, 12, 400, 0, 5, 1}
    ''' <summary>Cooking oil: 3 cases of 12, 60 off, VAT included.</summary>
    Public ReadOnly CookingOil As Decimal() = {3, 4, 3, 12, 620, 60, 0, 2}

    Public Function DocumentStatus(ByVal documentID As Integer) As Integer
        Return CInt(Scalar("SELECT documentstatus FROM document WHERE documentid=@p0 AND shopid=1", documentID))
    End Function
End Module

''' <summary>
''' The receipt logic on a connection of its own, as staff 2 in inventory 1.
''' </summary>
Public Class ModuleTest
    Implements IDisposable

    Protected ReadOnly cnn As MySqlConnection = New CDBUtil().EstablishConnection()
    Protected ReadOnly inv As New POSInventoryPOROModule.POSInventoryPOROModule(New CDBUtil(), cnn, 2, 1, 1)
    Protected resultText As String = ""

    ''' <summary>A receipt of the PO, made and loaded.</summary>
    Protected Function NewReceipt(ByVal poID As Integer) As DocumentWithCompareMaterial_Data
        Dim doc As New Document_Data
        Assert.True(inv.NewRODocumentFromPO(2, poID, 1, 2, 1, doc, resultText), resultText)
        Return Load(doc.DocumentID)
    End Function

    Protected Function Load(ByVal documentID As Integer) As DocumentWithCompareMaterial_Data
        Dim docData As DocumentWithCompareMaterial_Data = Nothing
        Assert.True(inv.CompareDocument_LoadDocumentDetail(documentID, 1, False, 0, 0, docData, resultText), resultText)
        Return docData
    End Function

    ''' <summary>Save and approve the receipt.</summary>
    Protected Sub Approve(ByVal docData As DocumentWithCompareMaterial_Data)
        Assert.True(inv.SaveROFromPODocumentDataIntoDB(docData.MainDocument, Date.Today, "", "", resultText), resultText)
        Assert.True(inv.ApproveROFromPODocumentData(docData.MainDocument, Date.Today, resultText), resultText)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        cnn.Close()
    End Sub
End Class
