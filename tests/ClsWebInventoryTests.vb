Imports ClsWebInventory

Public Class ClsWebInventoryTests

    ''' <summary>
    ''' Each list opens with a -1 entry for no selection. Days run from 1 to 31, and years, given 5
    ''' and 1, run from five years back to one year ahead: seven values.
    ''' </summary>
    <Fact>
    Public Sub DateListsStartWithNoDateThenTheirValues()
        Dim days As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Day(1)
        Dim years As List(Of DropDownListDate_Data) = Shops.DropDownListDate.Year(1, 5, 1)
        Assert.Equal(-1, days(0).Value)
        Assert.Equal(Enumerable.Range(1, 31), days.Skip(1).Select(Function(d) d.Value))
        Assert.Equal(-1, years(0).Value)
        Assert.Equal(Enumerable.Range(Now.Year - 5, 7), years.Skip(1).Select(Function(y) y.Value))
        ' Filtering the months to the two ends leaves the -1 entry, then 1 and 12.
        Assert.Equal({-1, 1, 12}, Shops.DropDownListDate.Month(1).Where(Function(m) m.Value < 2 OrElse m.Value = 12).Select(Function(m) m.Value))
    End Sub

    <Fact>
    Public Sub MonthAndStatusNamesFollowTheLanguage()
        ' Language 1 gives English and language 2 gives Thai, for month names and status names
        ' alike. Statuses come as 0 to 4 and then 99, so index 2 is status 2.
        Assert.Equal("January", Shops.DropDownListDate.Month(1)(1).Text)
        Assert.Equal("มกราคม", Shops.DropDownListDate.Month(2)(1).Text)
        Assert.Equal({0, 1, 2, 3, 4, 99}, Documents.Status(1).Select(Function(s) s.Value))
        Assert.Equal("Approved", Documents.Status(1)(2).Text)
        Assert.Equal("อนุมัติแล้ว", Documents.Status(2)(2).Text)
    End Sub

    <Fact>
    Public Sub StaffAndInventoriesComeFromTheDatabase()
        Dim staff As Staff_Data = Nothing
        Dim resultText As String = ""
        Using cnn = New CDBUtil().EstablishConnection()
            ' An unknown staff ID makes StaffInfo answer False and fill resultText with a reason.
            Assert.True(Staffs.StaffInfo(New CDBUtil(), cnn, 2, staff, resultText))
            Assert.Equal("Malee Srisuk", staff.StaffFirstName & " " & staff.StaffLastName)
            Assert.False(Staffs.StaffInfo(New CDBUtil(), cnn, 99999, staff, resultText))
            Assert.NotEqual("", resultText)
            ' the cashier's role may use inventory 1 for POs only: the view still holds the inventory in use
            Dim inventories As New List(Of Shop_Data)
            Assert.True(Shops.InventoryDefault(New CDBUtil(), cnn, 2, inventories, resultText))
            Assert.Equal({1, 2}, inventories.Select(Function(s) s.ProductLevelID))
            Assert.Equal({1, 2}, Shops.GetInventoryView(New CDBUtil(), cnn, 2, 3).Select(Function(s) s.ProductLevelID))
        End Using
    End Sub
End Class

''' <summary>
''' Clearing with staff 6 and type 2 removes only that staff's type-2 row. Staff 0 then removes the
''' type-2 rows of every staff, so only the type-1 row is left.
''' </summary>
Public Class ClearStaffAccessTests
    <Fact>
    Public Sub ClearingDropsTheMarksOfOneTypeForOneOrEveryStaff()
        TestData.Execute("DELETE FROM staffaccessdocument")
        TestData.Execute("INSERT INTO staffaccessdocument (StaffID, DocumentTypeID, DocumentID, ShopID) VALUES (5, 2, 1, 1), (6, 2, 2, 1), (5, 1, 1, 1)")
        Using cnn = New CDBUtil().EstablishConnection()
            ClsWebInventory.Shops.ClearCurrentStaffAccessDocument(New CDBUtil(), cnn, 6, 2)
            Assert.Equal(2L, TestData.Scalar("SELECT COUNT(*) FROM staffaccessdocument"))
            ClsWebInventory.Shops.ClearCurrentStaffAccessDocument(New CDBUtil(), cnn, 0, 2)
            Assert.Equal(1L, TestData.Scalar("SELECT COUNT(*) FROM staffaccessdocument WHERE DocumentTypeID=1"))
            Assert.Equal(1L, TestData.Scalar("SELECT COUNT(*) FROM staffaccessdocument"))
        End Using
    End Sub
End Class
