Imports System.Globalization
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace ClsWebInventory

    ''' <summary>
    ''' Value and Text pair for a list entry; Documents.Status fills it with a document status code
    ''' and its name.
    ''' </summary>
    Public Class ListItem_Data
        Public Value As Integer
        Public Text As String = ""
    End Class

    ''' <summary>
    ''' The same Value and Text pair, used for the day, month and year lists; Value -1 is the
    ''' leading "--" entry.
    ''' </summary>
    Public Class DropDownListDate_Data
        Public Value As Integer
        Public Text As String = ""
    End Class

    ''' <summary>
    ''' One productlevel row: ProductLevelID is the inventory's id and ProductLevelName is its shown
    ''' name.
    ''' </summary>
    Public Class Shop_Data
        Public ProductLevelID As Integer
        Public ProductLevelName As String = ""
    End Class

    ''' <summary>
    ''' Names read from the staffs table by StaffInfo.
    ''' </summary>
    Public Class Staff_Data
        Public StaffFirstName As String = ""
        Public StaffLastName As String = ""
    End Class

    Public Class Documents

        ''' <summary>
        ''' The button disables itself on its first click; the postback script that ASP.NET appends still runs.
        ''' </summary>
        Public Shared Sub ClickOnceButton(ByVal page As Page, ByVal button As HtmlButton)
            ' The attribute is assigned, not appended, so any onclick script already set on the
            ' button is replaced.
            button.Attributes("onclick") = "this.disabled=true;"
        End Sub

        ''' <summary>
        ''' The document statuses with their names in the language.
        ''' </summary>
        Public Shared Function Status(ByVal langID As Integer) As List(Of ListItem_Data)
            Dim names As String()
            ' Only langID 2 picks the second name list; every other langID, including unknown
            ' ones, gets the English names.
            If langID = 2 Then
                names = {"ยังไม่ได้บันทึก", "กำลังทำงาน", "อนุมัติแล้ว", "รับสินค้าบางส่วน", "เสร็จสิ้น", "ยกเลิก"}
            Else
                names = {"Not saved", "Working", "Approved", "Partly received", "Finished", "Cancelled"}
            End If
            ' values and names are matched by index, so both arrays must keep the same length and
            ' order; Cancelled is paired with 99, not 5.
            Dim values As Integer() = {0, 1, 2, 3, 4, 99}
            Dim result As New List(Of ListItem_Data)
            For index As Integer = 0 To values.Length - 1
                result.Add(New ListItem_Data With {.Value = values(index), .Text = names(index)})
            Next
            Return result
        End Function
    End Class

    Public Class Shops

        ''' <summary>
        ''' Items of the day, month and year lists; each starts with "--" of value -1 (no date).
        ''' </summary>
        Public Class DropDownListDate

            Public Shared Function Day(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                ' Every list starts from NoDate, so index 0 is always "--" and the real days 1 to
                ' 31 follow at indexes 1 to 31.
                Dim result As List(Of DropDownListDate_Data) = NoDate()
                For value As Integer = 1 To 31
                    result.Add(New DropDownListDate_Data With {.Value = value, .Text = CStr(value)})
                Next
                Return result
            End Function

            Public Shared Function Month(ByVal langID As Integer) As List(Of DropDownListDate_Data)
                ' InvariantCulture.MonthNames has 13 entries with an empty last one; the loop
                ' reads only indexes 0 to 11, so the empty entry never appears.
                Dim names As String() = CultureInfo.InvariantCulture.DateTimeFormat.MonthNames
                If langID = 2 Then names = {"มกราคม", "กุมภาพันธ์", "มีนาคม", "เมษายน", "พฤษภาคม", "มิถุนายน", "กรกฎาคม", "สิงหาคม", "กันยายน", "ตุลาคม", "พฤศจิกายน", "ธันวาคม"}
                Dim result As List(Of DropDownListDate_Data) = NoDate()
                For value As Integer = 1 To 12
                    ' value - 1 turns month numbers 1 to 12 into array indexes 0 to 11.
                    result.Add(New DropDownListDate_Data With {.Value = value, .Text = names(value - 1)})
                Next
                Return result
            End Function

            Public Shared Function Year(ByVal langID As Integer, ByVal yearsBack As Integer, ByVal yearsAhead As Integer) As List(Of DropDownListDate_Data)
                Dim result As List(Of DropDownListDate_Data) = NoDate()
                ' The range is counted from the current year: yearsBack 2 and yearsAhead 1 give
                ' four years after "--". If yearsBack + yearsAhead is negative, the loop does not
                ' run and only "--" is returned.
                For value As Integer = Now.Year - yearsBack To Now.Year + yearsAhead
                    result.Add(New DropDownListDate_Data With {.Value = value, .Text = CStr(value)})
                Next
                Return result
            End Function

            Private Shared Function NoDate() As List(Of DropDownListDate_Data)
                ' A new list is built on each call, so callers can add to the result without
                ' affecting other lists.
                Return New List(Of DropDownListDate_Data) From {New DropDownListDate_Data With {.Value = -1, .Text = "--"}}
            End Function
        End Class

        ''' <summary>
        ''' Drop the marks of documents of a type held open by a staff (staff 0: by every staff).
        ''' </summary>
        Public Shared Sub ClearCurrentStaffAccessDocument(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal documentTypeID As Integer)
            ' The same @p1 parameter is used on both sides of the OR; with staffID 0 the first
            ' test is true for every row, so all marks of the document type are deleted. The
            ' affected row count is discarded.
            objDB.sqlExecute("DELETE FROM staffaccessdocument WHERE DocumentTypeID=@p0 AND (@p1=0 OR StaffID=@p1)", objCnn, documentTypeID, staffID)
        End Sub

        ''' <summary>
        ''' The inventories a staff role may use, for any document type.
        ''' </summary>
        Public Shared Function InventoryDefault(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByRef listInv As List(Of Shop_Data), ByRef resultText As String) As Boolean
            ' DISTINCT is needed because staffroleinventory may list the same inventory once per
            ' document type; without it an inventory could appear several times. listInv is
            ' replaced even when the answer is False, and is then empty.
            listInv = ToShops(objDB.List("SELECT DISTINCT p.ProductLevelID, p.ProductLevelName FROM staffroleinventory s INNER JOIN productlevel p ON p.ProductLevelID=s.ProductLevelID WHERE s.StaffRoleID=@p0 ORDER BY p.ProductLevelID", objCnn, staffRoleID))
            If listInv.Count = 0 Then
                resultText = "This staff role may use no inventory."
                Return False
            End If
            ' resultText is left untouched on success.
            Return True
        End Function

        ''' <summary>
        ''' The inventory in view together with those the staff role may use.
        ''' </summary>
        Public Shared Function GetInventoryView(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal inventoryID As Integer, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            ' The OR returns the inventory in view just once, even when the role may use it too.
            ' If inventoryID is not in productlevel, only the role's inventories are returned,
            ' ordered by id.
            Return ToShops(objDB.List("SELECT ProductLevelID, ProductLevelName FROM productlevel WHERE ProductLevelID=@p0 OR ProductLevelID IN (SELECT ProductLevelID FROM staffroleinventory WHERE StaffRoleID=@p1) ORDER BY ProductLevelID", objCnn, inventoryID, staffRoleID))
        End Function

        ''' <summary>
        ''' Converts query rows in their existing order; both columns must be present in the
        ''' DataTable.
        ''' </summary>
        Private Shared Function ToShops(ByVal dt As DataTable) As List(Of Shop_Data)
            Dim result As New List(Of Shop_Data)
            For Each row As DataRow In dt.Rows
                result.Add(New Shop_Data With {.ProductLevelID = CInt(row("ProductLevelID")), .ProductLevelName = CStr(row("ProductLevelName"))})
            Next
            Return result
        End Function
    End Class

    Public Class Staffs

        Public Shared Function StaffInfo(ByVal objDB As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByRef staffData As Staff_Data, ByRef resultText As String) As Boolean
            ' Only the first matching row is used.
            Dim dt As DataTable = objDB.List("SELECT StaffFirstName, StaffLastName FROM staffs WHERE StaffID=@p0", objCnn, staffID)
            If dt.Rows.Count = 0 Then
                resultText = "No staff " & staffID & "."
                ' staffData keeps whatever the caller passed in when the staff is missing.
                Return False
            End If
            staffData = New Staff_Data With {.StaffFirstName = CStr(dt.Rows(0)("StaffFirstName")), .StaffLastName = CStr(dt.Rows(0)("StaffLastName"))}
            Return True
        End Function
    End Class

End Namespace
