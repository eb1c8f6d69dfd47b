Imports System.Drawing

Imports System.Data
Imports System.Collections.Generic
Imports System.Web.UI.WebControls
Imports POSMySQL.POSControl
Imports System.Configuration
Imports POSInventoryPOROModule
Imports pRoMiSeLanguage

Partial Class Inventory_ReceiveFromPO_New
    Inherits System.Web.UI.Page
#Region "Variable"
    ''' <summary>
    ''' Database helper behind every query on the page. Page_Load stores the connection from its
    ''' EstablishConnection call in objCnn, and the pair is handed to the shared ClsWebInventory
    ''' helpers and to objInv.
    ''' </summary>
    Dim objDB As New POSMySQL.POSControl.CDBUtil()
    ''' <summary>
    ''' Opened in Page_Load and closed in Page_Unload, so it lives for exactly one request. Every
    ''' handler and helper that queries runs between those two events.
    ''' </summary>
    Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection
    ''' <summary>
    ''' Holds the document being shown or changed. It starts empty on every request and is filled by
    ''' LoadNewDocument or CheckDocument. ShowReport, DisableButton and the add, update, delete,
    ''' save, approve, cancel and finish paths all read this same instance, so it must be loaded
    ''' before any of them runs.
    ''' </summary>
    Dim docData As New POSInventoryPOROModule.DocumentWithCompareMaterial_Data
    ''' <summary>
    ''' Properties of document type 2. InitialDocumentFormFromDocumentTypeProperty reads them to
    ''' hide the create button or to lock the price and discount inputs.
    ''' </summary>
    Dim docTypeProperty As DocumentTypeProperty_Data
    Dim xUtilsFunc As New POSMySQL.POSControl.UtilityFunction
    Dim formatObject As New POSMySQL.POSControl.FormatClass
    Private Zero As Decimal = 0
    ''' <summary>
    ''' Inventory module built in Page_Load from the staff, inventory and language IDs. Nearly every
    ''' document read and write goes through it, so it must exist before any helper below is called.
    ''' </summary>
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule
    ''' <summary>
    ''' Set to en-US in Page_Load and passed to every formatted ToString call. Numbers are therefore
    ''' written with a dot as the decimal separator whatever the server culture. Values that
    ''' ShowReport formats and then converts back to Decimal rely on that same separator.
    ''' </summary>
    Dim InvC As System.Globalization.CultureInfo
    ''' <summary>
    ''' Defaults to 1 and is replaced by the InvenID query value on every authenticated request.
    ''' ShopInfo selects this inventory in ddlInv, and the vendor-group handler passes it on.
    ''' </summary>
    Dim InvId As Integer = 1
    ''' <summary>
    ''' These three are defaults only. Page_Load overwrites each from the query string, or redirects
    ''' to logout when the value is missing or not numeric.
    ''' </summary>
    Dim langID As Integer = 1
    Dim staffID As Integer = 2
    Dim staffRoleID As Integer = 2
    ''' <summary>
    ''' Year span passed to DropDownListDate.Year for both the document-date and invoice-date rows.
    ''' Page_Init sets it, which runs before Page_Load fills the year lists.
    ''' </summary>
    Private startYearInCombo As Integer
    Private endYearInCombo As Integer
    Dim ListLangData As New List(Of pRoMiSeLanguage.Language_Data)
    ''' <summary>
    ''' Query-string suffix, starting with '&amp;', that carries the language, staff, role and
    ''' inventory IDs. Every redirect and pop-up URL on the page appends it, so the next request can
    ''' pass the identity checks in Page_Load.
    ''' </summary>
    Dim pms_url As String = ""
    ''' <summary>
    ''' Confirm texts loaded by SetLanguage from section 5 and written into the button onclick
    ''' handlers by DisableButton. SetLanguage therefore has to run first; if it fails, these stay
    ''' empty.
    ''' </summary>
    Dim msgSave As String = ""
    Dim msgApprove As String = ""
    Dim msgCancel As String = ""
    Dim msgDelete As String = ""
    Dim msgCloseDocument As String = ""
    Dim msgCheckMaterial As String = ""
    ''' <summary>
    ''' Names the input that caused a refresh. ShowReport uses it to move focus to the next input:
    ''' Amount to price, Price to discount, Discount to discount type, isDiscount to VAT, VAT to the
    ''' save button, and Unit to discount. It also uses it to decide whether the edit-panel price is
    ''' read back from the textbox. Initail means a fresh render with no triggering input.
    ''' </summary>
    Public Enum FocusControl
        Initail = -1
        Code = 0
        Amount = 1
        Price = 2
        Unit = 3
        Discount = 4
        isDiscount = 5
        VAT = 6
    End Enum
    ''' <summary>
    ''' Only the search button passes this value (2) as ROPOAction. The create button, the print
    ''' button and the pop-up opened automatically by DisableButton all pass 1.
    ''' </summary>
    Private ROPOAction As Integer = 2
#End Region
#Region "Initial Control"
    ''' <summary>
    ''' Set config Year in dropdownlist
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        ' A missing or non-numeric setting falls back to 5. The IsNumeric test also keeps CInt
        ' from throwing on text.
        If IsNumeric(ConfigurationManager.AppSettings("StartYearInCombo")) Then
            startYearInCombo = CInt(ConfigurationManager.AppSettings("StartYearInCombo"))
        Else
            startYearInCombo = 5
        End If
        If IsNumeric(ConfigurationManager.AppSettings("EndYearInCombo")) Then
            endYearInCombo = CInt(ConfigurationManager.AppSettings("EndYearInCombo"))
        Else
            endYearInCombo = 5
        End If
    End Sub

    ''' <summary>
    ''' Authenticates the caller, builds the per-request objects, and on first load fills the header
    ''' lists and chooses which document to show from the Action query value. On a postback it stops
    ''' after setup and the clicked control's handler does the rest. Order matters here: objInv must
    ''' exist before InitialDocumentFormFromDocumentTypeProperty, and SetLanguage must run before
    ''' any DisableButton call so the confirm texts are set.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If User.Identity.IsAuthenticated = True Then

            ClsWebInventory.Documents.ClickOnceButton(Page, btnSaveMaterial)
            objCnn = objDB.EstablishConnection()

            ' A missing or non-numeric LangID sends the user to logout. StaffID and StaffRoleID
            ' below follow the same rule.
            If Not (Request.QueryString("LangID") Is Nothing) And IsNumeric(Request.QueryString("LangID")) Then
                langID = CInt(Request.QueryString("LangID"))
            Else
                Response.Redirect("../logout.aspx")
            End If

            If Not (Request.QueryString("StaffID") Is Nothing) And IsNumeric(Request.QueryString("StaffID")) Then
                staffID = CInt(Request.QueryString("StaffID"))
            Else
                Response.Redirect("../logout.aspx")
            End If

            If Not (Request.QueryString("StaffRoleID") Is Nothing) And IsNumeric(Request.QueryString("StaffRoleID")) Then
                staffRoleID = CInt(Request.QueryString("StaffRoleID"))
            Else
                Response.Redirect("../logout.aspx")
            End If

            ' The StaffID in the URL must equal the signed-in user's name, and the staff and role
            ' pair must exist in the staffs table. Changing the query string to another staff
            ' member therefore ends at logout.
            If CStr(staffID) <> User.Identity.Name Or objDB.List("SELECT StaffID FROM staffs WHERE StaffID=@p0 AND StaffRoleID=@p1", objCnn, staffID, staffRoleID).Rows.Count = 0 Then
                Response.Redirect("../logout.aspx")
            End If

            pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID")

            Dim qerrorMsg As String = ""

            ClsWebInventory.Shops.ClearCurrentStaffAccessDocument(objDB, objCnn, 0, 2)

            Dim oldListInv As New List(Of ClsWebInventory.Shop_Data)
            ClsWebInventory.Shops.InventoryDefault(objDB, objCnn, staffRoleID, oldListInv, qerrorMsg)
            ' CInt throws when InvenID is missing or not numeric. Unlike the three IDs above, it
            ' has no redirect guard.
            InvId = CInt(Request.QueryString("InvenID"))

            ' A fresh, empty document object is created on every request. Only the branches below,
            ' or a handler, fill it.
            docData = New POSInventoryPOROModule.DocumentWithCompareMaterial_Data
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)
            SetLanguage()

            ' Loads this language's quantity and currency formats into formatObject. ShowReport
            ' and the edit panel format every number with them.
            xUtilsFunc.FormatParam(formatObject, langID, objCnn)  'รูปแบบจำนวนทศนิยม
            InvC = New System.Globalization.CultureInfo("en-US")

            ' Also runs on postbacks, so the document-type restrictions are applied again on every
            ' request.
            InitialDocumentFormFromDocumentTypeProperty()

            If Not Page.IsPostBack Then
                ' With argument 0, the Show* date helpers load complete year, month and day lists
                ' so today can be selected. ShowReport later narrows the document-date lists to
                ' the document's own date once its status is above 0.
                ShowYear(0)
                RdoDocs_DdlYear.SelectedValue = Now.Year
                ShowDueYear()
                RdoDues_DdlYear.SelectedValue = Now.Year
                ShowMonth(0)
                RdoDocs_DdlMonth.SelectedValue = Now.Month
                ShowDueMonth()
                RdoDues_DdlMonth.SelectedValue = Now.Month
                ShowDay(0)

                RdoDocs_DdlDay.SelectedValue = Now.Day
                ShowDueDay()
                RdoDues_DdlDay.SelectedValue = Now.Day
                ' ShopInfo must fill ddlInv before it is selected. The vendor-group list must
                ' exist before ShowVendor reads its selected value, which on first load is the -1
                ' placeholder inserted at index 0.
                ShopInfo(0)
                ddlInv.SelectedValue = InvId
                ShowVendorGroup()

                'อันนี้เอาไว้เลือก VendorGroup
                ShowVendor(CInt(ddlVendorGroup.SelectedValue), InvId)

                ' Action chooses the entry path. 1 opens the given document or the staff member's
                ' working document, 2 opens a given document, 3 opens one detail line for editing,
                ' 4 and 6 create a receipt from a referenced PO, and no Action searches for the
                ' working document. A non-numeric Action, or any other number, leaves the page
                ' with only the header lists filled.
                If Not Request.QueryString("Action") Is Nothing Then
                    If IsNumeric(Request.QueryString("Action")) Then
                        If Request.QueryString("Action") = 1 Then
                            ' The query string is compared numerically with 0. A value of 0 or
                            ' less skips the direct load and falls back to the working-document
                            ' search.
                            If Request.QueryString("DocumentID") > 0 Then
                                ' Load Document By DocumentID and DocumentShopID 
                                If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("OldDocumentShopID")), CInt(Request.QueryString("OldDocumentID")), qerrorMsg) Then
                                    DisableButton(docData)
                                    ShowReport(docData, FocusControl.Initail)
                                Else
                                    ' Find Working Document, If Found then Load Document By DocumentID and DocumentShopID 
                                    Dim foundDoc As Boolean = False
                                    ' CheckDocument's return value is ignored here. DisableButton
                                    ' and ShowReport render whatever docData holds, which is still
                                    ' the empty document when the search filled nothing.
                                    CheckDocument(staffID, qerrorMsg, foundDoc, docData)
                                    DisableButton(docData)
                                    ShowReport(docData, FocusControl.Initail)
                                End If
                            Else
                                ' Find Working Document, If Found then Load Document By DocumentID and DocumentShopID 
                                Dim foundDoc As Boolean = False
                                CheckDocument(staffID, qerrorMsg, foundDoc, docData)
                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                            End If
                        ElseIf Request.QueryString("Action") = 2 Then
                            ' Load Document By DocumentID and DocumentShopID 
                            If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("OldDocumentShopID")), CInt(Request.QueryString("OldDocumentID")), qerrorMsg) Then
                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                                ' ModeEdit marks a return from editing a line, so focus goes to
                                ' the quantity box. Otherwise it goes to the code box for entering
                                ' a new line.
                                If Not Request.QueryString("ModeEdit") Is Nothing Then
                                    txtAmount.Focus()
                                Else
                                    txtCode.Focus()
                                End If
                            Else
                                ' Shows the load error, then displays the staff member's working
                                ' document instead of the requested one.
                                msgResponse.Text = qerrorMsg
                                Dim foundDoc As Boolean = False
                                CheckDocument(staffID, qerrorMsg, foundDoc, docData)
                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                            End If
                        ElseIf Request.QueryString("Action") = 3 Then
                            ' Action 3 only does anything together with ModeEdit. Its load passes
                            ' 0 for both old-document IDs, unlike Actions 1 and 2, which forward
                            ' OldDocumentID and OldDocumentShopID from the query. A failed load
                            ' shows the error and then the working document.
                            If Not Request.QueryString("ModeEdit") Is Nothing Then
                                ' Load Document By DocumentID and DocumentShopID 
                                If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), 0, 0, qerrorMsg) Then
                                    DisableButton(docData)
                                    ShowReport(docData, FocusControl.Initail)
                                    txtAmount.Focus()
                                Else
                                    msgResponse.Text = qerrorMsg
                                    Dim foundDoc As Boolean = False
                                    CheckDocument(staffID, qerrorMsg, foundDoc, docData)
                                    DisableButton(docData)
                                    ShowReport(docData, FocusControl.Initail)
                                End If
                            End If
                        ElseIf Request.QueryString("Action") = 4 Then
                            ' Here DocumentID, DocumentShopID and DocumentStatus describe the
                            ' referenced PO. On success, CreateNewDocument has already copied the
                            ' new receipt's IDs into the hidden fields, so the redirect reopens
                            ' that receipt as Action 2.
                            If CreateNewDocument(CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentStatus")), qerrorMsg) Then
                                Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                            Else
                                msgResponse.Text = qerrorMsg
                                Dim foundDoc As Boolean = False
                                CheckDocument(staffID, qerrorMsg, foundDoc, docData)
                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                            End If
                        ElseIf Request.QueryString("Action") = 6 Then
                            ' Same create-and-reopen path as Action 4, with the same fallback to
                            ' the working document on failure.
                            If CreateNewDocument(CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentStatus")), qerrorMsg) Then
                                Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                            Else
                                msgResponse.Text = qerrorMsg
                                Dim foundDoc As Boolean = False
                                CheckDocument(staffID, qerrorMsg, foundDoc, docData)
                                DisableButton(docData)
                                ShowReport(docData, FocusControl.Initail)
                            End If
                        End If
                    End If
                Else
                    ' Find Working Document, If Found then Load Document By DocumentID and DocumentShopID 
                    Dim foundDoc As Boolean = False
                    ' Only this no-Action path turns a failed working-document search into a
                    ' browser alert built from qerrorMsg.
                    If Not CheckDocument(staffID, qerrorMsg, foundDoc, docData) Then
                        ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & qerrorMsg & "');", True)
                    End If
                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)
                End If
            End If
        Else
            ' Unauthenticated requests go straight to logout, before the connection is opened or
            ' any query runs.
            Response.Redirect("../logout.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Reads the type-2 document properties through objInv, so objInv must be created first. Runs
    ''' on every request, postbacks included.
    ''' </summary>
    Private Sub InitialDocumentFormFromDocumentTypeProperty()
        docTypeProperty = objInv.GetDocumentTypePropertyData(2)
        '1.ฟอร์ม ถ้าถูกตั้ง Property New Document By From Other Only ให้เอาปุ่ม New Document ออก
        If docTypeProperty.NewDocumentOnlyFromTemplate <> 0 Then
            ' A nonzero NewDocumentOnlyFromTemplate hides the create button through its display
            ' style. DisableButton never sets that button's display back to visible, so it stays
            ' hidden for every status.
            btnCreateDocument.Style.Add("display", "none")
        End If
        '2.ฟอร์ม ถ้าถูกตั้ง Property Can Edit DocDetail Only Amount ให้ Disabled object ของราคาต่อหน่วย,ส่วนลด,ชนิดส่วนลด ออก
        If docTypeProperty.CanEditDocDetailOnlyAmount = 1 Then
            ' Only the value 1 locks the price, discount and discount-type inputs. Any other value
            ' leaves them editable.
            txtPricePerUnit.Enabled = False
            txtDiscount.Enabled = False
            ddlDiscount.Enabled = False
        End If
        Dim dts As New DataTable
        Try
            dts = objDB.List("SELECT * FROM ProgramPropertyValue WHERE ProgramTypeID=" & 3 & " AND PropertyID=" & 18 & " AND  KeyID=" & 1, objCnn)
            If dts.Rows.Count > 0 Then
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Set Language into Document Menu
    ''' </summary>
    Sub SetLanguage()
        ' Any exception ends the method without a message. Examples are a missing XML file or a
        ' section with fewer entries than an index used below. Controls not yet assigned keep
        ' their markup text, and the msg* confirm texts stay empty.
        Try
            'Button 
            Dim fileName As String = "Language02.xml"

            ' Builds the path to Resources\Language02.xml under the application's physical root.
            ' The same path is used for all five sections read below.
            Dim path As String = Request.PhysicalApplicationPath

            path = path + "\Resources\"
            path = path + fileName

            'Menu Bar
            '10002, 1-10
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10002, 1, -1, langID, path)

            ' Section 1 of form 10002 feeds the ten toolbar and panel captions, in index order 0
            ' to 9.
            btnCreateDocument.InnerText = ListLangData(0).Lang
            btnSeachDocument.InnerText = ListLangData(1).Lang
            btnSave.InnerText = ListLangData(2).Lang
            btnAppove.InnerText = ListLangData(3).Lang
            btnCancelDocment.InnerText = ListLangData(4).Lang
            btnPrint.InnerText = ListLangData(5).Lang
            btnSaveMaterial.InnerText = ListLangData(6).Lang
            btnCancelMaterial.InnerText = ListLangData(7).Lang  'ยกเลิก
            btnDelete.InnerText = ListLangData(8).Lang
            btnFinishDocument.Text = ListLangData(9).Lang

            ' Section 2 feeds the header labels. Indexes 8 and 9 are never read, and lb11 takes
            ' index 10, so positions in the XML must stay as they are.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10002, 2, -1, langID, path)

            ''ฟอร์มเอกสาร (ส่วนบน หรือ Header ของ Document) เลขแรกของ langID คือ fromIDเลขที่2 lang ID
            lb1.Text = ListLangData(0).Lang
            lb2.Text = ListLangData(1).Lang
            lb3.Text = ListLangData(2).Lang
            lb4.Text = ListLangData(3).Lang
            lb5.Text = ListLangData(4).Lang
            lb6.Text = ListLangData(5).Lang
            lb7.Text = ListLangData(6).Lang
            lb8.Text = ListLangData(7).Lang
            lb11.Text = ListLangData(10).Lang
            lt.Text = ListLangData(11).Lang
            lbSupplierInvoiceRef.Text = ListLangData(12).Lang
            lbInvoicVAT.Text = ListLangData(13).Lang
            lbInvoiceDate.Text = ListLangData(14).Lang


            ' Section 3 feeds the grid column headers. The indexes do not follow column order (lh3
            ' takes 9, lh8 takes 11, lh11 takes 8), so any change to the XML entries must keep
            ' these positions.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10002, 3, -1, langID, path)

            'Label ช่องรายการ
            lh1.Text = ListLangData(0).Lang
            lh2.Text = ListLangData(1).Lang  'ชื่อสินค้า  
            lh3.Text = ListLangData(9).Lang
            lh4.Text = ListLangData(3).Lang
            lh5.Text = ListLangData(4).Lang
            lh6.Text = ListLangData(5).Lang
            lh7.Text = ListLangData(6).Lang
            lh8.Text = ListLangData(11).Lang
            ' lh9 gets fixed text here rather than text from the XML. DisableButton replaces it
            ' again when the PO-amount column is shown.
            lh9.Text = "รับครั้งที่"
            lh10.Text = ListLangData(10).Lang
            lh11.Text = ListLangData(8).Lang

            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10002, 4, -1, langID, path)

            'Footer
            lf1.Text = ListLangData(0).Lang
            lf2.Text = ListLangData(1).Lang
            lf3.Text = ListLangData(2).Lang
            lf4.Text = ListLangData(3).Lang
            lf5.Text = ListLangData(4).Lang

            ' Section 5 supplies the confirm-dialog texts that DisableButton writes into the
            ' button onclick handlers.
            ListLangData = pRoMiSeLanguage.pRoMiSeLanguage.ListLangInfo(10002, 5, -1, langID, path)

            'Alert
            msgSave = ListLangData(0).Lang
            msgApprove = ListLangData(1).Lang
            msgCancel = ListLangData(2).Lang
            msgDelete = ListLangData(3).Lang
            msgCheckMaterial = ListLangData(4).Lang
            msgCloseDocument = ListLangData(5).Lang
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Renders the whole page from objdocData: status label, header fields and date lists, and the
    ''' detail grid split into tr1 and tr2 around the line being edited. It then adds the summary
    ''' totals and the staff footer, and fills the edit panel either for the selected line or for a
    ''' material picked through the search pop-up. actionBy names the input that caused the refresh;
    ''' it decides where focus lands and how the line total is recomputed.
    ''' </summary>
    Sub ShowReport(ByVal objdocData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data, ByVal actionBy As FocusControl)
        Dim sCSS As String = ""
        Dim OrderState As Integer = 0
        ' index หลัก
        Dim indexItemGroup As Integer = 0

        Dim recNo As Integer = 0
        Dim i As Integer

        Dim dataMaterialCollect As List(Of POSInventoryPOROModule.ListMaterialDetail_Data)
        Dim materialStatusText As String = ""
        Dim foundEditRow As Boolean = False
        Dim UnitID As Integer = 0
        Dim Amount As Decimal = 0
        Dim receivedBeforeAmount As Decimal = 0
        Dim originalPOAmount As Decimal = 0
        Dim Discount As Decimal = 0
        Dim Price As Decimal = 0
        Dim Total As Decimal = 0
        Dim totalPO As Decimal = 0
        Dim unitNameText As String = ""
        Dim Vat As Integer = 0
        Dim isDiscount As Boolean = False

        ' ddlDiscount value 2 marks a percentage discount and 1 an amount discount. This matches
        ' how the edit line sets it below from DiscountPercent or DiscountAmount.
        If ddlDiscount.SelectedValue = 2 Then
            isDiscount = True
        End If

        ' Status -1 shows '-'. For any other status the label keeps its previous text when
        ' Documents.Status holds no matching value.
        If objdocData.MainDocument.DocumentStatus = -1 Then
            lbDocumentStatus.Text = "-"
        Else
            Dim listStatus As List(Of ClsWebInventory.ListItem_Data) = ClsWebInventory.Documents.Status(langID)
            If listStatus.Count > 0 Then
                For index As Integer = 0 To listStatus.Count - 1
                    If listStatus(index).Value = objdocData.MainDocument.DocumentStatus Then
                        lbDocumentStatus.Text = listStatus(index).Text
                        Exit For
                    End If
                Next
            End If
        End If

        ' Above 0, the document-date lists are rebuilt with only the document's own year, month
        ' and day, so a saved document's date cannot be changed. The document's year must
        ' therefore lie within the configured year range for the selection below to find it.
        If objdocData.MainDocument.DocumentStatus > 0 Then
            ShopInfo(objdocData.MainDocument.DocumentShopID)
            ShowYear(objdocData.MainDocument.DocumentDate.Year)
            ShowMonth(objdocData.MainDocument.DocumentDate.Month)
            ShowDay(objdocData.MainDocument.DocumentDate.Day)

            ddlVendorGroup.SelectedValue = CStr(objdocData.MainDocument.VendorGroupID)
            ' ShowVendor replaces its second argument with the shop stored for the group in
            ' vendorgroup. VendorGroupShopID here therefore has no effect on which vendors load.
            ShowVendor(objdocData.MainDocument.VendorGroupID, objdocData.MainDocument.VendorGroupShopID)
            ddlVendor.SelectedValue = CStr(objdocData.MainDocument.VendorID)
            ddlInv.SelectedValue = CStr(objdocData.MainDocument.DocumentShopID)
        Else
            ddlInv.SelectedValue = CStr(objdocData.MainDocument.DocumentShopID)
            ddlVendorGroup.SelectedValue = CStr(objdocData.MainDocument.VendorGroupID)
            ShowVendor(objdocData.MainDocument.VendorGroupID, objdocData.MainDocument.VendorGroupShopID)
            ddlVendor.SelectedValue = CStr(objdocData.MainDocument.VendorID)
        End If

        lbDocumentName.Text = objdocData.MainDocument.DocumentTypeName

        ' 2. Document Number: แสดงเลขที่เอกสาร ใน Advice Number 
        lbDocumentNumber.Text = objdocData.MainDocument.DocumentNumber
        ' 3. Document Ref Number: แสดงเลขที่เอกสาร ใน Invoice No. 
        lbDocumentRef.Text = objdocData.MainDocument.DocumentRefNumber
        'Advice Date
        ' 4. Docs Date: แสดงวันที่ ใน Advice Date
        If objdocData.MainDocument.DocumentDate = Nothing Then
            ' Nothing for a Date means its minimum value, so an unset document date shows today
            ' instead.
            RdoDocs_DdlDay.SelectedValue = Now.Day
            RdoDocs_DdlMonth.SelectedValue = Now.Month
            RdoDocs_DdlYear.SelectedValue = Now.Year
        Else
            RdoDocs_DdlDay.SelectedValue = CStr(objdocData.MainDocument.DocumentDate.Day)
            RdoDocs_DdlMonth.SelectedValue = CStr(objdocData.MainDocument.DocumentDate.Month)
            RdoDocs_DdlYear.SelectedValue = CStr(objdocData.MainDocument.DocumentDate.Year)
        End If
        If objdocData.MainDocument.InvoicePODate = Nothing Then
            ' -1 selects the no-date entry in each invoice-date list. btnSave treats any part left
            ' at -1 as no invoice date at all.
            RdoDues_DdlDay.SelectedValue = -1
            RdoDues_DdlMonth.SelectedValue = -1
            RdoDues_DdlYear.SelectedValue = -1
        Else
            RdoDues_DdlDay.SelectedValue = CStr(objdocData.MainDocument.InvoicePODate.Day)
            RdoDues_DdlMonth.SelectedValue = CStr(objdocData.MainDocument.InvoicePODate.Month)
            RdoDues_DdlYear.SelectedValue = CStr(objdocData.MainDocument.InvoicePODate.Year)
        End If
        txtInvoice.Text = objdocData.MainDocument.DocumentRefNumber

        txtNote.Text = objdocData.MainDocument.DocumentNote
        txtSuppliceInvoiceRef.Text = objdocData.MainDocument.InvoiceRef
        txtBeforVAT.Text = objdocData.MainDocument.InvoicePOTotalPriceBeforeVAT.ToString(formatObject.MaterialQtyFormat, InvC)
        txtIncludeVAT.Text = objdocData.MainDocument.InvoicePOTotalPriceIncludeVAT.ToString(formatObject.MaterialQtyFormat, InvC)

        ' Button visibility follows Action. 3 (editing a line) shows the material-cancel button in
        ' place of delete, and any other value shows save and delete. With no Action, the buttons
        ' keep their markup visibility.
        If Not Request.QueryString("Action") Is Nothing Then
            If Request.QueryString("Action") = 2 Then
                btnSaveMaterial.Visible = True
                btnDelete.Visible = True
                btnCancelMaterial.Visible = False
            ElseIf Request.QueryString("Action") = 3 Then
                btnSaveMaterial.Visible = True
                btnDelete.Visible = False
                btnCancelMaterial.Visible = True
            Else
                btnSaveMaterial.Visible = True
                btnDelete.Visible = True
                btnCancelMaterial.Visible = False
            End If
        End If

        Dim dtRef As New DataTable
        Dim POAmountShowType As Integer = 0
        ' For reference status 3 or 4, issmallunit holds the receipt count that SaveDocument
        ' wrote: 1 for a lone receipt against the PO, 2 or more when others exist. A value of 1
        ' shows a single PO-amount column; 0 or above 1 shows the original and already-received
        ' quantities. Rows(0) requires this document's row to exist.
        If docData.MainDocument.DocumentRefStatus = 3 Or docData.MainDocument.DocumentRefStatus = 4 Then
            dtRef = objDB.List("SELECT issmallunit FROM document WHERE documentid=" & docData.MainDocument.DocumentID & " AND shopid=" & docData.MainDocument.DocumentShopID, objCnn)
            POAmountShowType = CInt(dtRef.Rows(0)("issmallunit"))

        End If
        Dim dtPP As New DataTable
        ' OtherAmountDiscount is the value SaveDocument stores from txtDeliveryOther, shown with
        ' two decimals. The textbox is left unchanged when the query returns no row.
        dtPP = objDB.List("SELECT OtherAmountDiscount FROM document  WHERE documentid=" & docData.MainDocument.DocumentID & " AND shopid=" & docData.MainDocument.DocumentShopID, objCnn)
        If dtPP.Columns.Contains("OtherAmountDiscount") Then
            If (dtPP.Rows.Count > 0) Then
                txtDeliveryOther.Text = Format(dtPP.Rows(0)("OtherAmountDiscount"), "###0.00")
            End If
        Else
            txtDeliveryOther.Text = 0
        End If

        chk.InnerHtml = " <input type=""checkbox"" id=""chks_11"" type=""checkbox"" class=""chks_11"">"


        ' The search button is written as raw HTML. It opens SearchMaterials.aspx in a new window,
        ' passing the current Action, the document IDs from the hidden fields, and pms_url.
        bts.InnerHtml = "<button id=""btnSearchMaterial"" type=""button"" runat=""server"" style=""width: 100%;"" onclick=""JavaScript: newWindow = window.open( '../Inventory/SearchMaterials.aspx?Action=" & Request.QueryString("Action") & "&RequestFormID=ReceiveFromPO_New&DocumentID=" & Me.hdfDocumentID.Value & "&DocumentShopID=" & Me.hdfDocumentShopID.Value & pms_url & "', '', 'width=800,height=600,toolbar=0,location=0,directories=0,status=0,menuBar=0,scrollBars=1,resizable=1' ); newWindow.focus()"">...</button>"

        Dim vrow1 As New System.Text.StringBuilder
        Dim vrow2 As New System.Text.StringBuilder
        Dim vfooter As New System.Text.StringBuilder
        Dim tmpMaterialCode As String = ""
        recNo = 0

        ' Delete is disabled when the document has no lines, so there is nothing to tick.
        If objdocData.MainDocument.DocDetailList.Count > 0 Then
            btnDelete.Disabled = False
        Else
            btnDelete.Disabled = True
        End If
        ' recNo picks the line to edit by DocDetailID. It is -1 on a fresh render after a pop-up
        ' pick, so no line matches. In ModeEdit it is the DocDetailID query value, and otherwise
        ' it stays 0.
        If objdocData.MainDocument.DocDetailList.Count > 0 Then
            If Not Request.QueryString("selMaterial") Is Nothing Then
                Select Case actionBy
                    Case FocusControl.Initail
                        recNo = -1
                    Case Else
                        If Not Request.QueryString("ModeEdit") Is Nothing Then
                            recNo = CInt(Request.QueryString("DocDetailID"))
                        End If
                End Select
            Else
                If Not Request.QueryString("ModeEdit") Is Nothing Then
                    recNo = CInt(Request.QueryString("DocDetailID"))
                End If
            End If
            ' The loop runs over CompareWithMaterialList but reads DocDetailList at the same
            ' index. Both lists must therefore have the same length and the same order.
            For i = 0 To objdocData.CompareWithMaterialList.Count - 1

                Dim comparePOAmount As Decimal
                Dim unitAmount As Decimal
                unitAmount = 0
                ' unitAmount is the number of small units per entered unit. With UnitSmallAmount
                ' 24 and Amount 2 it is 12. A zero Amount falls back to the material's own
                ' UnitSmallAmount. Each result passes through a formatted string and back to
                ' Decimal, so it is rounded to MaterialQtyFormat.
                If objdocData.MainDocument.DocDetailList(i).Amount = Zero Then
                    unitAmount = objdocData.CompareWithMaterialList(i).MainMaterialData.UnitSmallAmount.ToString(formatObject.MaterialQtyFormat, InvC)
                Else
                    unitAmount = (objdocData.MainDocument.DocDetailList(i).UnitSmallAmount / objdocData.MainDocument.DocDetailList(i).Amount).ToString(formatObject.MaterialQtyFormat, InvC)
                End If
                ' comparePOAmount is the PO quantity expressed in the line's unit. For reference
                ' status 3 or 4 it divides the material's small amount by unitAmount (48 / 12 =
                ' 4). Otherwise it is OriginalDisplayAmount, and a zero unitAmount uses the
                ' material's small amount as is. Lines whose Amount differs from it are drawn in
                ' red with a cross icon.
                If unitAmount = Zero Then
                    comparePOAmount = objdocData.CompareWithMaterialList(i).MainMaterialData.UnitSmallAmount.ToString(formatObject.MaterialQtyFormat, InvC)
                ElseIf docData.MainDocument.DocumentRefStatus = 3 Or docData.MainDocument.DocumentRefStatus = 4 Then
                    comparePOAmount = (objdocData.CompareWithMaterialList(i).MainMaterialData.UnitSmallAmount / unitAmount).ToString(formatObject.MaterialQtyFormat, InvC)
                Else
                    comparePOAmount = objdocData.CompareWithMaterialList(i).OriginalDisplayAmount.ToString(formatObject.MaterialQtyFormat, InvC)
                End If

                ' The line being edited is not written to the grid; its values go to the edit
                ' panel after the loop. Setting indexItemGroup to -1 sends every later line to
                ' vrow2, so tr1 holds the lines before it and tr2 the lines after it.
                If recNo = objdocData.MainDocument.DocDetailList(i).DocDetailID Then
                    foundEditRow = True
                    ' Position in the two lists. btnSaveMaterial reads it back as the index for
                    ' UpdateMaterialInDocDetial.
                    hdfIndexList.Value = CStr(i)

                    tmpMaterialCode = objdocData.MainDocument.DocDetailList(i).MaterialCode
                    UnitID = objdocData.MainDocument.DocDetailList(i).UnitID
                    Vat = objdocData.MainDocument.DocDetailList(i).MaterialVATType
                    ' Already-received quantity is (OriginalSmallAmount × UnitRatio) minus
                    ' (RequestSmallAmount × UnitRatio), with each product rounded first. With 10
                    ' and 4 at ratio 1 it is 6. originalPOAmount then adds comparePOAmount to it.
                    receivedBeforeAmount = CDbl((objdocData.CompareWithMaterialList(i).OriginalSmallAmount * objdocData.CompareWithMaterialList(i).MainMaterialData.UnitRatio).ToString(formatObject.MaterialQtyFormat, InvC)) - CDbl((objdocData.CompareWithMaterialList(i).RequestSmallAmount * objdocData.CompareWithMaterialList(i).MainMaterialData.UnitRatio).ToString(formatObject.MaterialQtyFormat, InvC))
                    originalPOAmount = comparePOAmount + receivedBeforeAmount

                    ' btnSaveMaterial scales this value by the allowed over-receive percentage to
                    ' cap the quantity entered for this line.
                    hdfComparePOAmount.Value = CStr(comparePOAmount)

                    Amount = objdocData.MainDocument.DocDetailList(i).Amount
                    Price = objdocData.MainDocument.DocDetailList(i).PricePerUnit

                    ' An amount discount wins when both kinds are set. A line with neither keeps
                    ' Discount at 0 and leaves the dropdown as it was.
                    If objdocData.MainDocument.DocDetailList(i).DiscountAmount > Zero Then
                        Discount = objdocData.MainDocument.DocDetailList(i).DiscountAmount
                        ddlDiscount.SelectedValue = 1
                    ElseIf objdocData.MainDocument.DocDetailList(i).DiscountPercent > Zero Then
                        Discount = objdocData.MainDocument.DocDetailList(i).DiscountPercent
                        ddlDiscount.SelectedValue = 2
                    End If

                    ' VAT type 2 totals include tax (tax plus net price). Other types show the net
                    ' price only. This applies to both the PO side and this receipt's side.
                    If objdocData.MainDocument.DocDetailList(i).MaterialVATType = 2 Then
                        totalPO = (objdocData.MainDocument.DocDetailList(i).ReferenceProductTax + objdocData.MainDocument.DocDetailList(i).ReferenceNetPrice).ToString(formatObject.CurrencyFormat, InvC)
                        Total = (objdocData.MainDocument.DocDetailList(i).MaterialVAT + objdocData.MainDocument.DocDetailList(i).MaterialNetPrice).ToString(formatObject.CurrencyFormat, InvC)
                    Else
                        totalPO = objdocData.MainDocument.DocDetailList(i).ReferenceNetPrice.ToString(formatObject.CurrencyFormat, InvC)
                        Total = objdocData.MainDocument.DocDetailList(i).MaterialNetPrice.ToString(formatObject.CurrencyFormat, InvC)
                    End If
                    unitNameText = objdocData.MainDocument.DocDetailList(i).UnitName
                    indexItemGroup = -1

                    ' Read right after the dropdown is set, because every non-edit line in the
                    ' loop resets ddlDiscount to 1. The panel code after the loop restores the
                    ' dropdown from this flag.
                    isDiscount = (ddlDiscount.SelectedValue = 2)
                    ' Price, both discounts and the VAT type go into hidden fields.
                    ' btnSaveMaterial sends these stored values, so on save only the quantity and
                    ' unit come from the visible inputs.
                    hdfPricePerUnit.Value = objdocData.MainDocument.DocDetailList(i).PricePerUnit
                    hdfDiscountAmount.Value = objdocData.MainDocument.DocDetailList(i).DiscountAmount
                    hdfDiscountPercent.Value = objdocData.MainDocument.DocDetailList(i).DiscountPercent
                    hdfVATType.Value = objdocData.MainDocument.DocDetailList(i).MaterialVATType
                    '========================================================================================
                Else
                    ddlDiscount.SelectedValue = 1
                    sCSS = ""
                    ' indexItemGroup stays 0 until the edit line is met. Lines before it go to
                    ' vrow1 and lines after it to vrow2.
                    If indexItemGroup > -1 Then

                        If comparePOAmount <> objdocData.MainDocument.DocDetailList(i).Amount Then
                            sCSS = " style=""color:red;"""
                        End If
                        ' OrderState alternates the row1 and row0 classes and is shared by both
                        ' builders, so striping continues across the split.
                        If OrderState = 0 Then
                            vrow1.Append("<tr class=""row1""" + sCSS + ">")
                            OrderState = 1
                        Else
                            vrow1.Append("<tr class=""row0""" + sCSS + ">")
                            OrderState = 0
                        End If
                        vrow1.Append("<td style=""text-align:center;"">" & i + 1 & "</td>")
                        If comparePOAmount <> objdocData.MainDocument.DocDetailList(i).Amount Then
                            vrow1.Append("<td style=""text-align:center;""><img src=""../Images/crossbl.gif"" /></td>")
                        Else
                            vrow1.Append("<td style=""text-align:center;""><img src=""../Images/checkbl.gif"" /></td>")
                        End If

                        ' Only status 1 turns the code into a link that reopens the page as Action
                        ' 3 with ModeEdit and this line's DocDetailID, making the line editable.
                        ' Other statuses show plain text.
                        If objdocData.MainDocument.DocumentStatus = 1 Then
                            vrow1.Append("<td style=""text-align:left;""><a href=""ReceiveFromPO_New.aspx?Action=3&ModeEdit=1&DocDetailID=" & objdocData.MainDocument.DocDetailList(i).DocDetailID & "&DocumentID=" + Me.hdfDocumentID.Value & "&DocumentShopID=" & Me.hdfDocumentShopID.Value & pms_url & """>" & objdocData.MainDocument.DocDetailList(i).MaterialCode & "</a></td>")
                        Else
                            vrow1.Append(" <td style=""text-align:left;"">" & objdocData.MainDocument.DocDetailList(i).MaterialCode & "</td>")
                        End If

                        vrow1.Append(" <td style=""text-align:left;"">" & objdocData.MainDocument.DocDetailList(i).SupplierMaterialCode & "</td>")
                        vrow1.Append(" <td style=""text-align:left;"">" & objdocData.MainDocument.DocDetailList(i).MaterialName & "</td>")
                        ' Uses the same issmallunit choice as above. 0 or above 1 writes the
                        ' original PO quantity and the already-received quantity; 1 writes
                        ' comparePOAmount alone. DisableButton shows or hides the matching header
                        ' cell and sets the column spans to fit.
                        If docData.MainDocument.DocumentRefStatus = 3 Or docData.MainDocument.DocumentRefStatus = 4 Then
                            If POAmountShowType = 0 Or POAmountShowType > 1 Then
                                vrow1.Append(" <td style=""text-align:center;"">" & (objdocData.CompareWithMaterialList(i).OriginalSmallAmount * objdocData.CompareWithMaterialList(i).MainMaterialData.UnitRatio).ToString(formatObject.MaterialQtyFormat, InvC) & "</td>")
                                vrow1.Append(" <td style=""text-align:center;"">" & CDbl((objdocData.CompareWithMaterialList(i).OriginalSmallAmount * objdocData.CompareWithMaterialList(i).MainMaterialData.UnitRatio).ToString(formatObject.MaterialQtyFormat, InvC)) - CDbl((objdocData.CompareWithMaterialList(i).RequestSmallAmount * objdocData.CompareWithMaterialList(i).MainMaterialData.UnitRatio).ToString(formatObject.MaterialQtyFormat, InvC)) & "</td>")
                            Else
                                vrow1.Append(" <td style=""text-align:center;"">" & comparePOAmount & "</td>")
                            End If

                        Else
                            vrow1.Append(" <td style=""text-align:center;"">" & comparePOAmount & "</td>")
                        End If

                        ' Hidden inputs named hdf_m_, hdf_p_, hdf_d_b_ and hdf_d_p_ followed by
                        ' the row index carry the quantity, price, amount discount and percent
                        ' discount in formatted form.
                        vrow1.Append("<td style=""text-align:center;"">" & objdocData.MainDocument.DocDetailList(i).Amount.ToString(formatObject.MaterialQtyFormat, InvC) & "<input name=""hdf_m_" + CStr(i) + """ type=""hidden"" id=""hdf_m_" + CStr(i) + """ value=""" + objdocData.MainDocument.DocDetailList(i).Amount.ToString(formatObject.MaterialQtyFormat, InvC) + """></td>")
                        vrow1.Append("<td style=""text-align:left;"">" & objdocData.MainDocument.DocDetailList(i).UnitName & "</td>")
                        vrow1.Append("<td style=""text-align:right;"">" & objdocData.MainDocument.DocDetailList(i).PricePerUnit.ToString(formatObject.CurrencyFormat, InvC) + "<input name=""hdf_p_" + CStr(i) + """ type=""hidden"" id=""hdf_p_" + CStr(i) + """ value=""" + objdocData.MainDocument.DocDetailList(i).PricePerUnit.ToString(formatObject.CurrencyFormat, InvC) + """></td>")
                        vrow1.Append("<td style=""text-align:right;"">" & objdocData.MainDocument.DocDetailList(i).MaterialDiscount.ToString(formatObject.CurrencyFormat, InvC) + "<input name=""hdf_d_b_" + CStr(i) + """ type=""hidden"" id=""hdf_d_b_" + CStr(i) + """ value=""" + objdocData.MainDocument.DocDetailList(i).DiscountAmount.ToString(formatObject.CurrencyFormat, InvC) + """><input name=""hdf_d_p_" + CStr(i) + """ type=""hidden"" id=""hdf_d_p_" + CStr(i) + """ value=""" + objdocData.MainDocument.DocDetailList(i).DiscountPercent.ToString(formatObject.CurrencyFormat, InvC) + """></td>")
                        ' VAT types 0, 1 and 2 are shown as N, E and V.
                        Select Case objdocData.MainDocument.DocDetailList(i).MaterialVATType
                            Case 0
                                vrow1.Append("<td style=""text-align:center;"">N</td>")
                            Case 1
                                vrow1.Append("<td style=""text-align:center;"">E</td>")
                            Case 2
                                vrow1.Append("<td style=""text-align:center;"">V</td>")
                        End Select
                        If objdocData.MainDocument.DocDetailList(i).MaterialVATType = 2 Then
                            vrow1.Append("<td style=""text-align:right;"">" & (objdocData.MainDocument.DocDetailList(i).ReferenceProductTax + objdocData.MainDocument.DocDetailList(i).ReferenceNetPrice).ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                            vrow1.Append("<td style=""text-align:right;"">" & (objdocData.MainDocument.DocDetailList(i).MaterialVAT + objdocData.MainDocument.DocDetailList(i).MaterialNetPrice).ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        Else
                            vrow1.Append("<td style=""text-align:right;"">" & objdocData.MainDocument.DocDetailList(i).ReferenceNetPrice.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                            vrow1.Append("<td style=""text-align:right;"">" & objdocData.MainDocument.DocDetailList(i).MaterialNetPrice.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        End If

                        vrow1.Append("<td>")
                        ' Every line's checkbox posts its DocDetailID under the shared name chk.
                        ' btnDelete_ServerClick splits the posted value on commas.
                        vrow1.Append("<input type=""checkbox"" name=""chk"" value=""" & objdocData.MainDocument.DocDetailList(i).DocDetailID & """>")
                        vrow1.Append("</td>")
                        vrow1.Append("</tr>")

                    Else

                        ddlDiscount.SelectedValue = 1
                        sCSS = ""
                        ' Builds the same cells as the vrow1 branch. Any column change has to be
                        ' made in both branches and in the header column spans.
                        If comparePOAmount <> objdocData.MainDocument.DocDetailList(i).Amount Then
                            sCSS = " style=""color:red;"""
                        End If
                        If OrderState = 0 Then
                            vrow2.Append("<tr class=""row1""" + sCSS + ">")
                            OrderState = 1
                        Else
                            vrow2.Append("<tr class=""row0""" + sCSS + ">")
                            OrderState = 0
                        End If
                        vrow2.Append("<td style=""text-align:center;"">" & i + 1 & "</td>")
                        If comparePOAmount <> objdocData.MainDocument.DocDetailList(i).Amount Then
                            vrow2.Append("<td style=""text-align:center;""><img src=""../Images/crossbl.gif"" /></td>")
                        Else
                            vrow2.Append("<td style=""text-align:center;""><img src=""../Images/checkbl.gif"" /></td>")
                        End If

                        If objdocData.MainDocument.DocumentStatus = 1 Then
                            vrow2.Append("<td style=""text-align:left;""><a href=""ReceiveFromPO_New.aspx?Action=3&ModeEdit=1&DocDetailID=" & objdocData.MainDocument.DocDetailList(i).DocDetailID & "&DocumentID=" + Me.hdfDocumentID.Value & "&DocumentShopID=" & Me.hdfDocumentShopID.Value & pms_url & """>" & objdocData.MainDocument.DocDetailList(i).MaterialCode & "</a></td>")
                        Else
                            vrow2.Append(" <td style=""text-align:left;"">" & objdocData.MainDocument.DocDetailList(i).MaterialCode & "</td>")
                        End If

                        vrow2.Append(" <td style=""text-align:left;"">" & objdocData.MainDocument.DocDetailList(i).SupplierMaterialCode & "</td>")
                        vrow2.Append(" <td style=""text-align:left;"">" & objdocData.MainDocument.DocDetailList(i).MaterialName & "</td>")
                        If docData.MainDocument.DocumentRefStatus = 3 Or docData.MainDocument.DocumentRefStatus = 4 Then
                            If POAmountShowType = 0 Or POAmountShowType > 1 Then
                                vrow2.Append(" <td style=""text-align:center;"">" & (objdocData.CompareWithMaterialList(i).OriginalSmallAmount * objdocData.CompareWithMaterialList(i).MainMaterialData.UnitRatio).ToString(formatObject.MaterialQtyFormat, InvC) & "</td>")
                                vrow2.Append(" <td style=""text-align:center;"">" & CDbl((objdocData.CompareWithMaterialList(i).OriginalSmallAmount * objdocData.CompareWithMaterialList(i).MainMaterialData.UnitRatio).ToString(formatObject.MaterialQtyFormat, InvC)) - CDbl((objdocData.CompareWithMaterialList(i).RequestSmallAmount * objdocData.CompareWithMaterialList(i).MainMaterialData.UnitRatio).ToString(formatObject.MaterialQtyFormat, InvC)) & "</td>")
                            Else
                                vrow2.Append(" <td style=""text-align:center;"">" & comparePOAmount & "</td>")
                            End If

                        Else
                            vrow2.Append(" <td style=""text-align:center;"">" & comparePOAmount & "</td>")
                        End If
                        vrow2.Append("<td style=""text-align:center;"">" & objdocData.MainDocument.DocDetailList(i).Amount.ToString(formatObject.MaterialQtyFormat, InvC) + "<input name=""hdf_m_" + CStr(i) + """ type=""hidden"" id=""hdf_m_" + CStr(i) + """ value=""" + objdocData.MainDocument.DocDetailList(i).Amount.ToString(formatObject.MaterialQtyFormat, InvC) + """></td>")
                        vrow2.Append("<td style=""text-align:left;"">" & objdocData.MainDocument.DocDetailList(i).UnitName & "</td>")
                        vrow2.Append("<td style=""text-align:right;"">" & objdocData.MainDocument.DocDetailList(i).PricePerUnit.ToString(formatObject.CurrencyFormat, InvC) + "<input name=""hdf_p_" + CStr(i) + """ type=""hidden"" id=""hdf_p_" + CStr(i) + """ value=""" + objdocData.MainDocument.DocDetailList(i).PricePerUnit.ToString(formatObject.CurrencyFormat, InvC) + """></td>")
                        vrow2.Append("<td style=""text-align:right;"">" & objdocData.MainDocument.DocDetailList(i).MaterialDiscount.ToString(formatObject.CurrencyFormat, InvC) + "<input name=""hdf_d_b_" + CStr(i) + """ type=""hidden"" id=""hdf_d_b_" + CStr(i) + """ value=""" + objdocData.MainDocument.DocDetailList(i).DiscountAmount.ToString(formatObject.CurrencyFormat, InvC) + """><input name=""hdf_d_p_" + CStr(i) + """ type=""hidden"" id=""hdf_d_p_" + CStr(i) + """ value=""" + objdocData.MainDocument.DocDetailList(i).DiscountPercent.ToString(formatObject.CurrencyFormat, InvC) + """></td>")
                        Select Case objdocData.MainDocument.DocDetailList(i).MaterialVATType
                            Case 0
                                vrow2.Append("<td style=""text-align:center;"">N</td>")
                            Case 1
                                vrow2.Append("<td style=""text-align:center;"">E</td>")
                            Case 2
                                vrow2.Append("<td style=""text-align:center;"">V</td>")
                        End Select
                        If objdocData.MainDocument.DocDetailList(i).MaterialVATType = 2 Then
                            vrow2.Append("<td style=""text-align:right;"">" & (objdocData.MainDocument.DocDetailList(i).ReferenceProductTax + objdocData.MainDocument.DocDetailList(i).ReferenceNetPrice).ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                            vrow2.Append("<td style=""text-align:right;"">" & (objdocData.MainDocument.DocDetailList(i).MaterialVAT + objdocData.MainDocument.DocDetailList(i).MaterialNetPrice).ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        Else
                            vrow2.Append("<td style=""text-align:right;"">" & objdocData.MainDocument.DocDetailList(i).ReferenceNetPrice.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                            vrow2.Append("<td style=""text-align:right;"">" & objdocData.MainDocument.DocDetailList(i).MaterialNetPrice.ToString(formatObject.CurrencyFormat, InvC) & "</td>")
                        End If

                        vrow2.Append("<td>")
                        vrow2.Append("<input type=""checkbox"" name=""chk"" value=""" & objdocData.MainDocument.DocDetailList(i).DocDetailID & """>")
                        vrow2.Append("</td>")
                        vrow2.Append("</tr>")
                    End If

                End If

            Next
        End If

        ' Totals are written only for status 1 or higher. For a new or draft document the labels
        ' keep their previous text.
        If objdocData.MainDocument.DocumentStatus >= 1 Then
            ''Summary
            lbSubTotal.Text = objdocData.MainDocument.DocSummary.SubTotal.ToString(formatObject.CurrencyFormat, InvC)
            lbDiscount.Text = objdocData.MainDocument.DocSummary.Discount.ToString(formatObject.CurrencyFormat, InvC)
            lbNetPrice.Text = objdocData.MainDocument.DocSummary.NetPrice.ToString(formatObject.CurrencyFormat, InvC)
            lbTotalVAT.Text = objdocData.MainDocument.DocSummary.TotalVAT.ToString(formatObject.CurrencyFormat, InvC)
            lbGrandTotal.Text = objdocData.MainDocument.DocSummary.GrandTotal.ToString(formatObject.CurrencyFormat, InvC)
        End If

        'vFooter text
        vfooter.Append("<tfoot>")
        vfooter.Append("<tr style=""height:25px;"">")
        vfooter.Append("<td colspan=""15"">")
        vfooter.Append("<div class=""pagination"">")

        ' Each footer entry appears only when its staff ID is above 0. StaffInfo returns an empty
        ' name when the lookup fails.
        If objdocData.MainDocument.InsertStaffID > 0 Then
            vfooter.Append("<span style=""font-weight : bold;"">Created by: </span>" & "<span>" & Me.StaffInfo(objdocData.MainDocument.InsertStaffID) & "</span>" & " &nbsp;&nbsp;")
        End If
        If objdocData.MainDocument.UpdateStaffID > 0 Then
            vfooter.Append("<span style=""font-weight : bold;"">Updated by: </span>" & "<span>" & Me.StaffInfo(objdocData.MainDocument.UpdateStaffID) & "</span>" & " &nbsp;&nbsp;")
        End If
        If objdocData.MainDocument.ApproveDocStaffID > 0 Then
            vfooter.Append("<span style=""font-weight : bold;"">Approve by: </span>" & "<span>" & Me.StaffInfo(objdocData.MainDocument.ApproveDocStaffID) & "</span>" & " &nbsp;&nbsp;")
        End If
        If objdocData.MainDocument.CancelStaffID > 0 Then
            vfooter.Append("<span style=""font-weight : bold;"">Cancel by: </span>" & "<span>" & Me.StaffInfo(objdocData.MainDocument.CancelStaffID) & "</span>" & " &nbsp;&nbsp;")
        End If

        vfooter.Append("</div>")
        vfooter.Append("</td>")
        vfooter.Append("</tr>")
        vfooter.Append("</tfoot>")

        ' The lookup key is lower-case action, and ASP.NET query-string lookups ignore case. This
        ' therefore matches Action 3 and shows the trEdit row only while a line is being edited.
        If Request.QueryString("action") = 3 Then
            trEdit.Style.Add("display", "")
        Else
            trEdit.Style.Add("display", "none")
        End If

        'end vFooter text


        tr1.Text = vrow1.ToString
        tr2.Text = vrow2.ToString
        ft.Text = vfooter.ToString

        ' When the edit line was found, the panel is filled from its stored values. The material
        ' is looked up again by code, and nothing is filled when that search returns no rows.
        If foundEditRow Then
            dataMaterialCollect = SearchMaterialByCodeAndName(docData, tmpMaterialCode, materialStatusText)
            If dataMaterialCollect.Count > 0 Then
                btnSaveMaterial.Disabled = False
                txtCode.Text = tmpMaterialCode
                txtAmount.Text = Amount.ToString(formatObject.MaterialQtyFormat, InvC)
                lbMaterialName.Text = dataMaterialCollect.Item(0).MaterialName
                ' Restores the discount type that the loop may have reset to 1 while rendering
                ' later lines.
                ddlDiscount.SelectedValue = If(isDiscount, 2, 1)
                lbMaterialSupplier.Text = ""
                lbMaterialName.ForeColor = System.Drawing.Color.Black
                txtDiscount.Text = Discount.ToString(formatObject.CurrencyFormat, InvC)
                ' UnitName reloads the unit list with the line's UnitID selected and writes that
                ' unit's default price into the price boxes. For actionBy Initail, the Case Else
                ' below overwrites that price with the line's stored price.
                UnitName(docData, FocusControl.Price, recNo, dataMaterialCollect.Item(0).MaterialID, UnitID, CInt(Request.QueryString("DocumentShopID")))  'หน่วย
                txtDiscount.Text = Discount.ToString(formatObject.CurrencyFormat, InvC)
                ddlVAT.SelectedValue = CStr(Vat)
                lbCode.Text = tmpMaterialCode
                lbOriginalPOAmount.Text = originalPOAmount.ToString(formatObject.CurrencyFormat, InvC)
                lbPOAmount.Text = receivedBeforeAmount.ToString(formatObject.CurrencyFormat, InvC)
                lbDiscountValue.Text = Discount.ToString(formatObject.CurrencyFormat, InvC)
                lbTotalPO.Text = totalPO.ToString(formatObject.MaterialQtyFormat, InvC)
                lbUnitNameValue.Text = unitNameText
                Select Case Vat
                    Case 0
                        lbVATValue.Text = "N"
                    Case 1
                        lbVATValue.Text = "E"
                    Case 2
                        lbVATValue.Text = "V"
                End Select
                ' When an amount, price, discount or VAT edit caused the refresh, the price is
                ' read from the textbox (CDec throws on non-numeric text) and the VAT type is
                ' passed as it is. Otherwise the stored price is shown, and VAT type 2 is passed
                ' to CalculateMaterialTotalPrice as 0.
                Select Case actionBy
                    Case FocusControl.Amount, FocusControl.Price, FocusControl.Discount, FocusControl.VAT
                        Price = CDec(txtPricePerUnit.Text)
                        Total = objInv.CalculateMaterialTotalPrice(Amount, Price, Discount, isDiscount, Vat)
                    Case Else
                        txtPricePerUnit.Text = CStr(Price)
                        lbPricePerUnitValue.Text = CStr(Price)
                        If Vat = 2 Then
                            Total = objInv.CalculateMaterialTotalPrice(Amount, Price, Discount, isDiscount, 0)
                        Else
                            Total = objInv.CalculateMaterialTotalPrice(Amount, Price, Discount, isDiscount, Vat)
                        End If
                End Select
                lbTotal.Text = Total.ToString(formatObject.CurrencyFormat, InvC)
            End If

            ' Focus moves to the input after the one named by actionBy. VAT moves focus to the
            ' save button only for Action 2 or 3.
            Select Case actionBy
                Case FocusControl.Amount
                    txtPricePerUnit.Focus()
                Case FocusControl.Price
                    txtDiscount.Focus()
                Case FocusControl.Discount
                    ddlDiscount.Focus()
                Case FocusControl.isDiscount
                    ddlVAT.Focus()
                Case FocusControl.VAT
                    If Not Request.QueryString("Action") Is Nothing Then
                        If Request.QueryString("Action") = 2 Then
                            btnSaveMaterial.Focus()
                        ElseIf Request.QueryString("Action") = 3 Then
                            btnSaveMaterial.Focus()
                        End If
                    End If
                Case FocusControl.Unit
                    txtDiscount.Focus()
            End Select

        ElseIf Not Request.QueryString("selMaterial") Is Nothing And actionBy = FocusControl.Initail Then
            ' Handles a material picked in the search pop-up on a fresh render. The code comes
            ' from the MaterialCode query value, the quantity from AddAmount and the VAT type from
            ' MaterialTaxType. UnitName with unit -1 selects the default unit and its price.
            dataMaterialCollect = SearchMaterialByCodeAndName(docData, Request.QueryString("MaterialCode"), materialStatusText)
            If dataMaterialCollect.Count > 0 Then
                btnSaveMaterial.Disabled = False
                txtCode.Text = Request.QueryString("MaterialCode")
                lbMaterialName.Text = dataMaterialCollect.Item(0).MaterialName
                lbMaterialName.ForeColor = System.Drawing.Color.Black
                txtAmount.Text = dataMaterialCollect.Item(0).AddAmount.ToString(formatObject.MaterialQtyFormat, InvC)
                txtAmount.Focus()
                txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                ddlVAT.SelectedValue = CStr(dataMaterialCollect.Item(0).MaterialTaxType)
                UnitName(docData, FocusControl.Code, recNo, dataMaterialCollect.Item(0).MaterialID, -1, CInt(Request.QueryString("DocumentShopID")))  'หน่วย

                ' Each value stays 0 unless its box holds numeric text, so a blank field still
                ' yields a total.
                If IsNumeric(txtAmount.Text) Then
                    Amount = txtAmount.Text
                End If
                If IsNumeric(txtPricePerUnit.Text) Then
                    Price = txtPricePerUnit.Text
                End If
                If IsNumeric(txtDiscount.Text) Then
                    Discount = txtDiscount.Text
                End If

                Total = objInv.CalculateMaterialTotalPrice(Amount, Price, Discount, isDiscount, CInt(ddlVAT.SelectedValue))

                lbTotal.Text = Total.ToString(formatObject.CurrencyFormat, InvC)

            Else
                ' An unknown code disables save, shows No Data in red and zeroes the quantity,
                ' price and discount. UnitName is called with material 0, which leaves a single
                ' '--' unit when the module returns no units.
                btnSaveMaterial.Disabled = True
                lbMaterialName.Text = "No Data"
                lbMaterialName.ForeColor = System.Drawing.Color.Red
                txtAmount.Text = Zero.ToString(formatObject.MaterialQtyFormat, InvC)
                txtCode.Focus()
                txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                UnitName(docData, FocusControl.Code, -1, 0, -1, CInt(Request.QueryString("DocumentShopID")))  'หน่วย

                lbTotal.Text = ""
                txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                txtPricePerUnit.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

            End If

        Else

            ' With no line to edit and no pop-up pick, only the focus is moved.
            Select Case actionBy
                Case FocusControl.Amount
                    txtPricePerUnit.Focus()
                Case FocusControl.Price
                    txtDiscount.Focus()
                Case FocusControl.Discount
                    ddlDiscount.Focus()
                Case FocusControl.isDiscount
                    ddlVAT.Focus()
                Case FocusControl.VAT
                    If Not Request.QueryString("Action") Is Nothing Then
                        If Request.QueryString("Action") = 2 Then
                            btnSaveMaterial.Focus()
                        ElseIf Request.QueryString("Action") = 3 Then
                            btnSaveMaterial.Focus()
                        End If
                    End If
                Case FocusControl.Unit
                    txtDiscount.Focus()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' With selYear 0, every year in the configured range is added. Otherwise only the matching
    ''' year is added, leaving the list empty when that year is out of range. ShowMonth and ShowDay
    ''' apply the same rule to months and days.
    ''' </summary>
    Sub ShowYear(ByVal selYear As Integer)
        'Year
        RdoDocs_DdlYear.Items.Clear()
        Dim listYear As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Year(langID, startYearInCombo, endYearInCombo)
        If listYear.Count > 0 Then
            Dim newItem As ListItem
            If selYear = 0 Then
                For index As Integer = 0 To listYear.Count - 1
                    newItem = New ListItem
                    newItem.Text = listYear(index).Text
                    newItem.Value = CStr(listYear(index).Value)
                    RdoDocs_DdlYear.Items.Add(newItem)
                Next
            Else
                For index As Integer = 0 To listYear.Count - 1
                    If selYear = listYear(index).Value Then
                        newItem = New ListItem
                        newItem.Text = listYear(index).Text
                        newItem.Value = CStr(listYear(index).Value)
                        RdoDocs_DdlYear.Items.Add(newItem)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    Sub ShowMonth(ByVal selMonth As Integer)
        'Month
        RdoDocs_DdlMonth.Items.Clear()
        Dim listMonth As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Month(langID)
        If listMonth.Count > 0 Then
            Dim newItem As ListItem
            If selMonth = 0 Then
                For index As Integer = 0 To listMonth.Count - 1
                    newItem = New ListItem
                    newItem.Text = listMonth(index).Text
                    newItem.Value = CStr(listMonth(index).Value)
                    RdoDocs_DdlMonth.Items.Add(newItem)
                Next
            Else
                For index As Integer = 0 To listMonth.Count - 1
                    If selMonth = listMonth(index).Value Then
                        newItem = New ListItem
                        newItem.Text = listMonth(index).Text
                        newItem.Value = CStr(listMonth(index).Value)
                        RdoDocs_DdlMonth.Items.Add(newItem)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    Sub ShowDay(ByVal selDay As Integer)
        'Day
        RdoDocs_DdlDay.Items.Clear()
        Dim listDay As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Day(langID)
        If listDay.Count > 0 Then
            Dim newItem As ListItem
            If selDay = 0 Then
                For index As Integer = 0 To listDay.Count - 1
                    newItem = New ListItem
                    newItem.Text = listDay(index).Text
                    newItem.Value = CStr(listDay(index).Value)
                    RdoDocs_DdlDay.Items.Add(newItem)
                Next
            Else
                For index As Integer = 0 To listDay.Count - 1
                    If selDay = listDay(index).Value Then
                        newItem = New ListItem
                        newItem.Text = listDay(index).Text
                        newItem.Value = CStr(listDay(index).Value)
                        RdoDocs_DdlDay.Items.Add(newItem)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' The invoice-date lists are always complete, so the invoice date stays editable after
    ''' ShowReport locks the document date.
    ''' </summary>
    Sub ShowDueYear()
        'Year
        RdoDues_DdlYear.Items.Clear()
        Dim listYear As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Year(langID, startYearInCombo, endYearInCombo)
        If listYear.Count > 0 Then
            Dim newItem As ListItem
            For index As Integer = 0 To listYear.Count - 1
                newItem = New ListItem
                newItem.Text = listYear(index).Text
                newItem.Value = CStr(listYear(index).Value)
                RdoDues_DdlYear.Items.Add(newItem)
            Next
        End If
    End Sub
    Sub ShowDueMonth()
        'Month
        RdoDues_DdlMonth.Items.Clear()
        Dim listMonth As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Month(langID)
        If listMonth.Count > 0 Then
            Dim newItem As ListItem
            For index As Integer = 0 To listMonth.Count - 1
                newItem = New ListItem
                newItem.Text = listMonth(index).Text
                newItem.Value = CStr(listMonth(index).Value)
                RdoDues_DdlMonth.Items.Add(newItem)
            Next
        End If
    End Sub
    Sub ShowDueDay()
        'Day
        RdoDues_DdlDay.Items.Clear()
        Dim listDay As List(Of ClsWebInventory.DropDownListDate_Data) = ClsWebInventory.Shops.DropDownListDate.Day(langID)
        If listDay.Count > 0 Then
            Dim newItem As ListItem
            For index As Integer = 0 To listDay.Count - 1
                newItem = New ListItem
                newItem.Text = listDay(index).Text
                newItem.Value = CStr(listDay(index).Value)
                RdoDues_DdlDay.Items.Add(newItem)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills ddlInv from ListInventoryName for this role. When that returns nothing, it falls back
    ''' to GetInventoryView and uses product-level names and IDs. Either way the list ends with
    ''' InvId selected.
    ''' </summary>
    Sub ShopInfo(ByVal selShop As Integer)
        Dim listShop As New List(Of ClsWebInventory.Shop_Data)

        Dim listInv As New List(Of POSInventoryPOROModule.ListInventory_Data)
        Dim msgError As String = ""
        objInv.ListInventoryName(staffRoleID, 2, listInv, msgError)
        If listInv.Count > 0 Then
            ddlInv.Items.Clear()

            If ddlInv.Items.Count = 0 Then
                For index As Integer = 0 To listInv.Count - 1
                    ddlInv.Items.Insert(index, listInv(index).InventoryName)
                    ddlInv.Items(index).Value = CStr(listInv(index).InventoryID)

                Next

            End If
        Else
            listShop = ClsWebInventory.Shops.GetInventoryView(objDB, objCnn, InvId, staffRoleID)
            ddlInv.Items.Clear()
            If ddlInv.Items.Count = 0 Then
                For index As Integer = 0 To listShop.Count - 1
                    ddlInv.Items.Insert(index, listShop(index).ProductLevelName)
                    ddlInv.Items(index).Value = CStr(listShop(index).ProductLevelID)
                Next

            End If
        End If
        If ddlInv.Items.Count > 0 Then
            ddlInv.SelectedValue = InvId
        End If
    End Sub
    ''' <summary>
    ''' Adds the groups from Vendor_ListVendorGroup, then puts a '-- Select --' entry with value -1
    ''' at the top, which becomes the first-load selection. Items are appended without clearing, and
    ''' Page_Load calls this only on first load.
    ''' </summary>
    Sub ShowVendorGroup()
        Dim listVendorGroup As New List(Of ListVendorGroup_Data)
        Dim tmpVendorGroup As ListItem
        Dim MsgError = ""
        If objInv.Vendor_ListVendorGroup(listVendorGroup, MsgError) Then
            If listVendorGroup.Count > 0 Then
                For index As Integer = 0 To listVendorGroup.Count - 1
                    tmpVendorGroup = New ListItem
                    tmpVendorGroup.Text = listVendorGroup(index).VendorGroupName
                    tmpVendorGroup.Value = listVendorGroup(index).VendorGroupID
                    ddlVendorGroup.Items.Add(tmpVendorGroup)
                Next

            End If
        End If
        ddlVendorGroup.Items.Insert(0, "-- Select --")
        ddlVendorGroup.Items(0).Value = "-1"
    End Sub
    ''' <summary>
    ''' Rebuilds ddlVendor for one group. The shop passed in is replaced by the shopid stored for
    ''' that group, or by 1 when no row is found, as for the -1 placeholder. The list always starts
    ''' with '-- Select --' (-1).
    ''' </summary>
    Sub ShowVendor(ByVal vendorGroupID As Integer, ByVal vendorShop As Integer)

        Dim listVendor As New List(Of ListVendorDetail_Data)
        Dim tmpVendor As ListItem
        Dim MsgError = ""
        ddlVendor.Items.Clear()

        Dim dt As New DataTable
        dt = objDB.List("select * from vendorgroup where vendorgroupid=" & vendorGroupID, objCnn)
        If dt.Rows.Count > 0 Then
            vendorShop = CInt(dt.Rows(0)("shopid"))
        Else
            vendorShop = 1
        End If
        If objInv.Vendor_ListVendor(vendorGroupID, vendorShop, listVendor, MsgError) Then

            If listVendor.Count > 0 Then
                For index As Integer = 0 To listVendor.Count - 1
                    tmpVendor = New ListItem
                    tmpVendor.Text = listVendor(index).VendorName
                    tmpVendor.Value = listVendor(index).VendorID
                    ddlVendor.Items.Add(tmpVendor)
                Next
            End If
        End If
        ddlVendor.Items.Insert(0, "-- Select --")
        ddlVendor.Items(0).Value = "-1"
    End Sub

    ''' <summary>
    ''' Function for disable menu that hidden in the present document's status.
    ''' </summary>
    ''' <param name="docData"></param>
    ''' <remarks></remarks>
    Sub DisableButton(ByVal docData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data)

        ' Builds the PO search pop-up script with ROPOAction=1. It is registered only when the
        ' document status is -1, so a page with no document opens the search by itself.
        Dim openDocumentPOlist As String = ""
        openDocumentPOlist = "window.open('SearchDocument.aspx?RequestFormID=ReceiveFromPO_New&DocumentTypeID=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "&ROPOAction=1','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
        ' Each action button asks for confirmation using the texts SetLanguage loaded. Cancelling
        ' the browser dialog returns false and stops the postback.
        btnSave.Attributes("onclick") = "if (! confirm('" & msgSave & "')) return false;"
        btnDelete.Attributes("onclick") = "if (! confirm('" & msgDelete & "')) return false;"
        btnFinishDocument.Attributes("onclick") = "if (! confirm('" & msgCloseDocument & "')) return false;"
        btnAppove.Attributes("onclick") = "if (! confirm('" & msgApprove & "')) return false;"
        btnCancelDocment.Attributes("onclick") = "if (! confirm('" & msgCancel & "')) return false;"

        'hidden Amount [PO] and [รวมยอดรวม] in REceive document
        If docData.MainDocument.DocumentRefStatus = 3 Or docData.MainDocument.DocumentRefStatus = 4 Then
            Dim dtRef As New DataTable
            Dim POAmountShowType As Integer = 0

            ' issmallunit is the receipt count written by SaveDocument. For 1, the PO-amount cell
            ' and header are hidden and the spans drop to 12. For any other value they are shown,
            ' lh9 is relabelled and the spans become 13. In both cases, reference status 4 hides
            ' the finish button and status 3 shows it.
            dtRef = objDB.List("SELECT issmallunit FROM document WHERE documentid=" & docData.MainDocument.DocumentID & " AND shopid=" & docData.MainDocument.DocumentShopID, objCnn)
            POAmountShowType = CInt(dtRef.Rows(0)("issmallunit"))
            If POAmountShowType = 1 Then
                tdlbPOAmount.Style.Add("display", "none")
                clh9.Style.Add("display", "none")
                If docData.MainDocument.DocumentRefStatus = 4 Then
                    btnFinishDocument.Style.Add("display", "none")
                Else
                    btnFinishDocument.Style.Add("display", "")
                End If
                col1.ColSpan = 12
                col2.ColSpan = 12
                col3.ColSpan = 12
                col4.ColSpan = 12
                col5.ColSpan = 12
            Else
                If docData.MainDocument.DocumentRefStatus = 4 Then
                    btnFinishDocument.Style.Add("display", "none")
                Else
                    btnFinishDocument.Style.Add("display", "")
                End If
                clh9.Style.Add("display", "")
                tdlbPOAmount.Style.Add("display", "")

                lh9.Text = "รับครั้งที่ 1"
                col1.ColSpan = 13
                col2.ColSpan = 13
                col3.ColSpan = 13
                col4.ColSpan = 13
                col5.ColSpan = 13
            End If
        Else
            ' Documents without reference status 3 or 4 never show the PO-amount column or the
            ' finish button, and the spans are set to 12.
            tdlbPOAmount.Style.Add("display", "none")
            clh9.Style.Add("display", "none")
            btnFinishDocument.Style.Add("display", "none")

            col1.ColSpan = 12
            col2.ColSpan = 12
            col3.ColSpan = 12
            col4.ColSpan = 12
            col5.ColSpan = 12

        End If

        ' Sets button states by document status. 0 keeps only save and cancel visible. -1 means
        ' nothing is loaded: create depends on StaffCanPODocument, the header inputs are locked
        ' and the PO search opens. 1 enables save and print and locks the inventory. 2, 3, 4 and
        ' 99 lock the header and hide save and approve. Any other status leaves the markup state.
        Select Case docData.MainDocument.DocumentStatus
            Case 0
                btnCreateDocument.Disabled = True
                btnSeachDocument.Disabled = True
                btnSave.Disabled = False
                btnAppove.Disabled = True
                btnCancelDocment.Disabled = False
                btnPrint.Disabled = True

                btnCreateDocument.Style.Add("display", "none")
                btnSeachDocument.Style.Add("display", "none")
                btnAppove.Style.Add("display", "none")
                btnPrint.Style.Add("display", "none")

            Case -1
                'New Document
                If objInv.StaffCanPODocument Then
                    btnCreateDocument.Disabled = False
                Else
                    btnCreateDocument.Disabled = True
                End If
                btnSeachDocument.Disabled = False
                btnSave.Disabled = True
                btnAppove.Disabled = True
                btnCancelDocment.Disabled = True
                btnPrint.Disabled = True

                ddlInv.Enabled = False

                RdoDocs_DdlDay.Enabled = False
                RdoDocs_DdlMonth.Enabled = False
                RdoDocs_DdlYear.Enabled = False
                ddlVendorGroup.Enabled = False
                ddlVendor.Enabled = False

                txtInvoice.ReadOnly = True

                txtNote.ReadOnly = True

                btnSave.Style.Add("display", "none")
                btnAppove.Style.Add("display", "none")
                btnCancelDocment.Style.Add("display", "none")
                btnPrint.Style.Add("display", "none")
                ' Registered under the key KEY. ClientScript accepts a given type and key only
                ' once per page, so a later registration with KEY in the same request is ignored.
                Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", openDocumentPOlist, True)

            Case 1
                btnCreateDocument.Disabled = False
                btnSeachDocument.Disabled = False
                btnSave.Disabled = False
                btnPrint.Disabled = False

                btnPrint.Style.Add("display", "")

                ddlInv.Enabled = False

            Case 2, 3, 4, 99
                ddlInv.Enabled = False
                ddlVendor.Enabled = False
                ddlVendorGroup.Enabled = False

                btnCreateDocument.Disabled = False
                btnSeachDocument.Disabled = False
                btnSave.Disabled = True
                btnAppove.Disabled = True
                btnPrint.Disabled = False

                btnSave.Style.Add("display", "none")
                btnAppove.Style.Add("display", "none")

        End Select
    End Sub
    ''' <summary>
    ''' Function for set text of reference supplier and material name 
    ''' and fill Unit in DropDownList depend on PO material's Unit.
    ''' </summary>
    ''' <param name="docData"></param>
    ''' <param name="actionby"></param>
    ''' <param name="EditDocDetailID"></param>
    ''' <param name="materialID"></param>
    ''' <param name="selUnitID"></param>
    ''' <remarks></remarks>
    Sub UnitName(ByVal docData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data, ByVal actionby As FocusControl, ByVal editDocDetailID As Integer, ByVal materialID As Integer, ByVal selUnitID As Integer, ByVal ShopID As Integer)

        Dim listMaterialUnit As New List(Of POSInventoryPOROModule.MaterialUnitForDocDetail_Data)
        Dim MsgError = ""

        Dim tmpMaterialUnit As ListItem

        Dim ClickUnit As Decimal
        Dim UnitPrice As Decimal

        ' The list is rebuilt on every call. The selected unit is the one equal to selUnitID, or
        ' the IsDefault unit when selUnitID is -1. If several units match, the last one wins.
        ddlUnit.Items.Clear()
        ClickUnit = 0
        UnitPrice = 0

        'load unit of POMat. on docDetail 
        listMaterialUnit = objInv.GetMaterialUnitNameForAddUpdateDocDetail(docData.MainDocument, editDocDetailID, materialID, False, ShopID)
        If listMaterialUnit.Count > 0 Then
            For index As Integer = 0 To listMaterialUnit.Count - 1
                tmpMaterialUnit = New ListItem
                tmpMaterialUnit.Text = listMaterialUnit(index).UnitLargeName
                tmpMaterialUnit.Value = listMaterialUnit(index).UnitLargeID
                ddlUnit.Items.Add(tmpMaterialUnit)

                If selUnitID > -1 Then
                    If listMaterialUnit(index).UnitLargeID = selUnitID Then
                        ClickUnit = listMaterialUnit(index).UnitLargeID
                        UnitPrice = listMaterialUnit(index).DefaultPrice
                    End If
                Else
                    If listMaterialUnit(index).IsDefault Then
                        ClickUnit = listMaterialUnit(index).UnitLargeID
                        UnitPrice = listMaterialUnit(index).DefaultPrice
                    End If
                End If
            Next
        Else
            ' With no units, a single '--' entry (-1) is added and ClickUnit stays 0, so the price
            ' boxes are left untouched.
            ddlUnit.Items.Insert(0, "--")
            ddlUnit.Items(0).Value = -1

        End If

        If ClickUnit > 0 Then
            ddlUnit.SelectedValue = ClickUnit
            txtPricePerUnit.Text = UnitPrice.ToString(formatObject.CurrencyFormat, InvC)
            lbPricePerUnitValue.Text = UnitPrice.ToString(formatObject.CurrencyFormat, InvC)
        End If

        Select Case actionby
            Case FocusControl.Unit
                If UnitPrice > Zero Then
                    txtPricePerUnit.Text = UnitPrice.ToString(formatObject.CurrencyFormat, InvC)
                    lbPricePerUnitValue.Text = UnitPrice.ToString(formatObject.CurrencyFormat, InvC)
                End If
            Case Else

        End Select

        ' Stores the material, the chosen unit (0 when none matched) and the detail ID.
        ' btnSaveMaterial reads hdfMaterialID as the line's material.
        hdfMaterialID.Value = materialID
        hdfMaterialUnitID.Value = ClickUnit
        hdfDocDetailID.Value = editDocDetailID

    End Sub
    ''' <summary>
    ''' Function for initial value in textbox by default
    ''' </summary>
    ''' <param name="actionBy"></param>
    ''' <remarks></remarks>
    Sub InitailMaterialInControl(ByVal actionBy As FocusControl)
        ' Reloads the document from the query IDs first, because docData is empty on a postback.
        ' If loading fails, the reason is shown along with the staff member's working document.
        Dim dataMaterialCollect As List(Of POSInventoryPOROModule.ListMaterialDetail_Data)
        Dim materialStatusText As String = ""
        Dim Amount As Decimal = 0
        Dim Price As Decimal = 0
        Dim Discount As Decimal = 0
        Dim Total As Decimal = 0
        Dim isDiscount As Boolean = False

        If ddlDiscount.SelectedValue = 2 Then
            isDiscount = True
        End If
        If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("OldDocumentShopID")), CInt(Request.QueryString("OldDocumentID")), materialStatusText) Then
            DisableButton(docData)
            ' Only ModeEdit together with Initail redraws the whole report. txtCode_TextChanged
            ' passes Code, so a typed code always takes the lookup branch below.
            If Not Request.QueryString("ModeEdit") Is Nothing And actionBy = FocusControl.Initail Then

                ShowReport(docData, FocusControl.Initail)

                txtAmount.Focus()
            Else
                ' Looks up the typed code against the loaded document. If found, it fills the
                ' name, AddAmount, a zero discount and the default unit with its price, then
                ' computes the total with the selected VAT type. If not found, it shows No Data
                ' and zeroes the inputs.
                dataMaterialCollect = SearchMaterialByCodeAndName(docData, txtCode.Text, materialStatusText)
                If dataMaterialCollect.Count > 0 Then
                    btnSaveMaterial.Disabled = False
                    lbMaterialName.Text = dataMaterialCollect.Item(0).MaterialName
                    lbMaterialName.ForeColor = System.Drawing.Color.Black
                    txtAmount.Text = dataMaterialCollect.Item(0).AddAmount.ToString(formatObject.MaterialQtyFormat, InvC)
                    txtAmount.Focus()
                    txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    UnitName(docData, FocusControl.Code, -1, dataMaterialCollect.Item(0).MaterialID, -1, CInt(Request.QueryString("DocumentShopID")))  'หน่วย

                    If IsNumeric(txtAmount.Text) Then
                        Amount = txtAmount.Text
                    End If

                    If IsNumeric(txtPricePerUnit.Text) Then
                        Price = txtPricePerUnit.Text
                    End If
                    If IsNumeric(txtDiscount.Text) Then
                        Discount = txtDiscount.Text
                    End If
                    Total = objInv.CalculateMaterialTotalPrice(Amount, Price, Discount, isDiscount, ddlVAT.SelectedValue)

                    lbTotal.Text = Total.ToString(formatObject.CurrencyFormat, InvC)

                Else
                    btnSaveMaterial.Disabled = True
                    lbMaterialName.Text = "No Data"
                    lbMaterialName.ForeColor = System.Drawing.Color.Red
                    txtAmount.Text = Zero.ToString(formatObject.MaterialQtyFormat, InvC)
                    txtCode.Focus()
                    txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                    UnitName(docData, FocusControl.Code, -1, 0, -1, CInt(Request.QueryString("DocumentShopID")))  'หน่วย

                    lbTotal.Text = ""
                    txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    txtPricePerUnit.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                End If
            End If

        Else
            msgResponse.Text = materialStatusText
            Dim foundDoc As Boolean = False
            CheckDocument(staffID, materialStatusText, foundDoc, docData)
            DisableButton(docData)
            ShowReport(docData, FocusControl.Initail)
        End If
    End Sub
    ''' <summary>
    ''' Set control in paneledit
    ''' </summary>
    ''' <param name="focusControls"></param>
    ''' <remarks></remarks>
    Sub SetMaterialInControl(ByVal focusControls As FocusControl, ByVal materialCode As String, ByVal updateRows As Boolean)

        Dim dataMaterialCollect As List(Of POSInventoryPOROModule.ListMaterialDetail_Data)
        Dim materialStatusText As String = ""
        Dim materialCodes As String = ""
        Dim Amount As Decimal = 0
        Dim Price As Decimal = 0
        Dim Discount As Decimal = 0
        Dim Total As Decimal = 0
        Dim isDiscount As Boolean = False

        If ddlDiscount.SelectedValue = 2 Then
            isDiscount = True
        End If

        If Not updateRows Then
            materialCodes = txtCode.Text
        Else
            materialCodes = materialCode
        End If

        Amount = txtAmount.Text
        Discount = txtDiscount.Text
        If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("OldDocumentShopID")), CInt(Request.QueryString("OldDocumentID")), materialStatusText) Then
            DisableButton(docData)
            If Not Request.QueryString("ModeEdit") Is Nothing Then
                ShowReport(docData, focusControls)
            Else
                dataMaterialCollect = SearchMaterialByCodeAndName(docData, materialCodes, materialStatusText)
                If dataMaterialCollect.Count > 0 Then
                    btnSaveMaterial.Disabled = False
                    lbMaterialName.Text = dataMaterialCollect.Item(0).MaterialName
                    lbMaterialName.ForeColor = System.Drawing.Color.Black
                    txtAmount.Text = Amount.ToString(formatObject.MaterialQtyFormat, InvC)
                    txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                    UnitName(docData, focusControls, -1, dataMaterialCollect.Item(0).MaterialID, CInt(ddlUnit.SelectedValue), CInt(Request.QueryString("DocumentShopID")))  'หน่วย

                    If IsNumeric(txtAmount.Text) Then
                        Amount = txtAmount.Text
                    End If
                    If IsNumeric(txtPricePerUnit.Text) Then
                        Price = txtPricePerUnit.Text
                    End If
                    If IsNumeric(txtDiscount.Text) Then
                        Discount = txtDiscount.Text
                    End If

                    Total = objInv.CalculateMaterialTotalPrice(Amount, Price, Discount, isDiscount, ddlVAT.SelectedValue)
                    lbTotal.Text = Total.ToString(formatObject.CurrencyFormat, InvC)
                Else
                    btnSaveMaterial.Disabled = True
                    lbMaterialName.Text = "No Data"
                    lbMaterialName.ForeColor = System.Drawing.Color.Red
                    txtAmount.Text = Zero.ToString(formatObject.MaterialQtyFormat, InvC)
                    txtAmount.Focus()
                    txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)

                    UnitName(docData, focusControls, -1, 0, CInt(ddlUnit.SelectedValue), CInt(Request.QueryString("DocumentShopID")))  'หน่วย

                    txtDiscount.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                    txtPricePerUnit.Text = Zero.ToString(formatObject.CurrencyFormat, InvC)
                End If

                Select Case focusControls
                    Case FocusControl.Amount
                        txtPricePerUnit.Focus()
                    Case FocusControl.Price
                        txtDiscount.Focus()
                    Case FocusControl.Discount
                        ddlDiscount.Focus()
                    Case FocusControl.isDiscount
                        ddlVAT.Focus()
                    Case FocusControl.VAT
                        If Not Request.QueryString("Action") Is Nothing Then
                            If Request.QueryString("Action") = 2 Then
                                btnSaveMaterial.Focus()
                            ElseIf Request.QueryString("Action") = 3 Then
                                btnSaveMaterial.Focus()
                            End If
                        End If
                    Case FocusControl.Unit
                        txtDiscount.Focus()
                End Select
            End If

        Else
            msgResponse.Text = materialStatusText
            Dim foundDoc As Boolean = False
            CheckDocument(staffID, materialStatusText, foundDoc, docData)
            DisableButton(docData)
            ShowReport(docData, FocusControl.Initail)
        End If
    End Sub

#End Region
#Region "Action DocDetail Product & Document"

    ''' <summary>
    ''' Every line change first reloads the document with LoadNewDocument, because docData starts
    ''' empty on each postback; the module call then changes docData.MainDocument. Either failure
    ''' sends the user to the default page with a=1 and the identity parameters.
    ''' </summary>
    Function AddMaterialInDocDetial(ByVal materialId As Integer, ByVal Amount As Decimal, ByVal UnitId As Integer, ByVal price As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean

        If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("OldDocumentShopID")), CInt(Request.QueryString("OldDocumentID")), resultText) Then

            If objInv.AddDocDetailForRODocument(docData.MainDocument, materialId, Amount, UnitId, price, discountAmount, discountPercent, vatType, resultText) Then

                Return True
            Else

                ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & resultText & "');", True)
                Response.Redirect("../default.aspx?a=1&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID"))

                Return False
            End If
        Else
            ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & resultText & "');", True)
            Response.Redirect("../default.aspx?a=1&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID"))
            Return False
        End If

    End Function

    ''' <summary>
    ''' indexList is the list position that ShowReport stored in hdfIndexList for the edited line. A
    ''' load failure and an update failure both return False, with the reason in resultText.
    ''' </summary>
    Function UpdateMaterialInDocDetial(ByVal indexList As Integer, ByVal materialId As Integer, ByVal Amount As Decimal, ByVal UnitId As Integer, ByVal price As Decimal, ByVal discountAmount As Decimal, ByVal discountPercent As Decimal, ByVal vatType As Integer, ByRef resultText As String) As Boolean

        If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("OldDocumentShopID")), CInt(Request.QueryString("OldDocumentID")), resultText) Then

            If objInv.UpdateDocDetailForRODocument(docData.MainDocument, indexList, materialId, Amount, UnitId, price, discountAmount, discountPercent, vatType, resultText) Then

                Return True
            Else

                Return False
            End If
        Else

            Return False
        End If

    End Function

    ''' <summary>
    ''' docDetailId holds the DocDetailID values taken from the ticked chk boxes. The document is
    ''' reloaded before the module removes them.
    ''' </summary>
    Function DeleteMaterialInDocDetail(ByVal docDetailId As Integer(), ByRef resultText As String) As Boolean

        If LoadNewDocument(CInt(Request.QueryString("DocumentShopID")), CInt(Request.QueryString("DocumentID")), CInt(Request.QueryString("OldDocumentShopID")), CInt(Request.QueryString("OldDocumentID")), resultText) Then
            If objInv.DeleteDocDetail(docDetailId, docData.MainDocument, resultText) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the module's list, which is empty when no material matches. Callers use only the
    ''' first item.
    ''' </summary>
    Function SearchMaterialByCodeAndName(ByVal docData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data, ByVal searchCode As String, ByRef resultText As String) As List(Of POSInventoryPOROModule.ListMaterialDetail_Data)

        Dim dataCollect As New List(Of POSInventoryPOROModule.ListMaterialDetail_Data)
        objInv.Material_GetMaterialByCode(searchCode, docData.MainDocument, dataCollect, resultText)
        Return dataCollect
    End Function

    ''' <summary>
    ''' Joins the first and last names with two spaces, or returns an empty string when the lookup
    ''' fails.
    ''' </summary>
    Function StaffInfo(ByVal staffId As Integer) As String

        Dim StaffData As ClsWebInventory.Staff_Data
        Dim ErrorMsg As String = ""
        Dim staffName As String = ""
        If ClsWebInventory.Staffs.StaffInfo(objDB, objCnn, staffId, StaffData, ErrorMsg) Then
            staffName = StaffData.StaffFirstName & "  " & StaffData.StaffLastName
        Else
            staffName = ""
        End If
        Return staffName
    End Function

#End Region
#Region "Action Document"
    ''' <summary>
    ''' Builds a type-2 receipt from the referenced PO through NewRODocumentFromPO. It copies the
    ''' resulting IDs into the hidden fields on success and on failure; Page_Load's Action 4 and 6
    ''' redirect reads them from there.
    ''' </summary>
    Function CreateNewDocument(ByVal refDocumentID As Integer, ByVal refDocumentShopID As Integer, ByVal refDocumentStatus As Integer, ByRef resultText As String) As Boolean

        If objInv.NewRODocumentFromPO(2, refDocumentID, refDocumentShopID, refDocumentStatus, refDocumentShopID, docData.MainDocument, resultText) Then

            hdfDocumentID.Value = docData.MainDocument.DocumentID
            hdfDocumentShopID.Value = docData.MainDocument.DocumentShopID

            Return True
        Else
            hdfDocumentID.Value = docData.MainDocument.DocumentID
            hdfDocumentShopID.Value = docData.MainDocument.DocumentShopID
            Return False
        End If
    End Function

    ''' <summary>
    ''' Saves the header first. It then writes DocumentHeader=1 and the other amount, and stores in
    ''' issmallunit how many type-2 receipts with status other than 99 reference the same PO. For
    ''' example, three such receipts store 3, while one or none stores 1. Finally it saves the
    ''' supplier invoice date and totals. ShowReport and DisableButton read that count to choose the
    ''' PO-amount columns.
    ''' </summary>
    Function SaveDocument(ByVal DocumentDate As Date, ByVal note As String, ByVal invoiceNo As String, ByVal PODate As Date, ByVal POInvoiceRef As String, ByVal POTotalPriceBeforeVAT As Decimal, ByVal POTotalPriceIncludeVAT As Decimal, ByVal deliveryOther As Decimal, ByRef resultText As String) As Boolean


        If objInv.SaveROFromPODocumentDataIntoDB(docData.MainDocument, DocumentDate, note, invoiceNo, resultText) Then
            hdfDocumentID.Value = docData.MainDocument.DocumentID
            hdfDocumentShopID.Value = docData.MainDocument.DocumentShopID

            objDB.sqlExecute("UPDATE document SET DocumentHeader=1,OtherAmountDiscount=" & deliveryOther & " WHERE documentid=" & docData.MainDocument.DocumentID & " AND shopid=" & docData.MainDocument.DocumentShopID, objCnn)
            Dim dt As New DataTable
            Dim count As Integer = 0
            dt = objDB.List("SELECT COUNT(*) as countNumber FROM document WHERE documenttypeid=2 AND documentidref=" & docData.MainDocument.DocumentRefID & " AND DocIDRefShopID=" & docData.MainDocument.DocumentRefShopID & " AND documentstatus<>" & 99, objCnn)
            count = CInt(dt.Rows(0)("countNumber"))
            If count > 1 Then
                objDB.sqlExecute("UPDATE document SET issmallunit=" & count & "  WHERE documentid=" & docData.MainDocument.DocumentID & " AND shopid=" & docData.MainDocument.DocumentShopID, objCnn)
            Else
                objDB.sqlExecute("UPDATE document SET issmallunit=" & 1 & " WHERE documentid=" & docData.MainDocument.DocumentID & " AND shopid=" & docData.MainDocument.DocumentShopID, objCnn)
            End If
            If objInv.SaveInvoicePODataForRODocumentIntoDB(docData.MainDocument, PODate, POTotalPriceBeforeVAT, POTotalPriceIncludeVAT, resultText) Then
                Return True
            Else
                Return False
            End If

        Else
            hdfDocumentID.Value = docData.MainDocument.DocumentID
            hdfDocumentShopID.Value = docData.MainDocument.DocumentShopID
            Return False
        End If

    End Function

    Function CancelDocment(ByRef docData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data, ByRef resultText As String) As Boolean

        If objInv.CancelDocument(docData.MainDocument, resultText) Then
            Return True
        Else
            Return False
        End If
    End Function

    Function FinishDocument(ByRef docData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data, ByRef resultText As String) As Boolean

        If objInv.FinishPODocumentDataFromRO(docData.MainDocument, resultText) Then
            Return True
        Else

            Return False
        End If
    End Function

    ''' <summary>
    ''' Approval goes through the date check first. The date that check returns is the one passed to
    ''' ApproveROFromPODocumentData.
    ''' </summary>
    Function ApproveDocument(ByRef docData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data, ByRef resultText As String) As Boolean

        Dim loadDate As Date
        If CheckApproveDateDocument(docData, loadDate, resultText) Then

            If objInv.ApproveROFromPODocumentData(docData.MainDocument, loadDate, resultText) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' On an invalid date, the returned date is reset to the document's current date and False is
    ''' returned with the module's reason.
    ''' </summary>
    Function CheckApproveDateDocument(ByRef docData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data, ByRef newDocumentDate As Date, ByRef resultText As String) As Boolean

        If Not objInv.Document_CheckValidDateForApproveDocument(docData.MainDocument, newDocumentDate, resultText) Then
            newDocumentDate = docData.MainDocument.DocumentDate

            Return False
        Else
            If docData.MainDocument.DocumentDate = newDocumentDate Then
                newDocumentDate = docData.MainDocument.DocumentDate
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Searches for the staff member's type-2 working document. When the search succeeds and the
    ''' document's status is 0, it is passed to CancelDocument and redrawn. The hidden fields then
    ''' receive the document IDs.
    ''' </summary>
    Function CheckDocument(ByVal StaffID As Integer, ByRef resultText As String, ByRef foundDocument As Boolean, ByRef docData As POSInventoryPOROModule.DocumentWithCompareMaterial_Data) As Boolean
        If objInv.CompareDocument_SearchWorkingDocumentForThisStaff(StaffID, 2, foundDocument, docData, resultText) Then
            If docData.MainDocument.DocumentStatus = 0 Then
                objInv.CancelDocument(docData.MainDocument, resultText)
                ShowReport(docData, FocusControl.Initail)
            End If
            hdfDocumentID.Value = docData.MainDocument.DocumentID
            hdfDocumentShopID.Value = docData.MainDocument.DocumentShopID
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fills the shared docData. On success, the hidden fields receive the document IDs and the
    ''' CanReceiveAmountUpToPercent setting that btnSaveMaterial checks. On failure, all three are
    ''' set to 0 and an alert is registered.
    ''' </summary>
    Function LoadNewDocument(ByVal ShopID As Integer, ByVal DocID As Integer, ByVal oldShopID As Integer, ByVal oldDocID As Integer, ByRef resultText As String) As Boolean
        If objInv.CompareDocument_LoadDocumentDetail(DocID, ShopID, False, oldDocID, oldShopID, docData, resultText) Then
            hdfDocumentID.Value = docData.MainDocument.DocumentID
            hdfDocumentShopID.Value = docData.MainDocument.DocumentShopID
            hdfCanReceiveAmountUpToPercent.Value = docData.MainDocument.DocumentTypeProperty.CanReceiveAmountUpToPercent
            Return True
        Else
            hdfDocumentID.Value = 0
            hdfDocumentShopID.Value = 0
            hdfCanReceiveAmountUpToPercent.Value = 0
            ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & resultText & "');", True)
            Return False
        End If

    End Function

#End Region

    ''' <summary>
    ''' Closes the connection opened in Page_Load at the end of every request.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Validates the two dates, picks where the document IDs come from, reloads the document, saves
    ''' it, and on success reopens it as Action 2.
    ''' </summary>
    Protected Sub btnSave_ServerClick(sender As Object, e As EventArgs) Handles btnSave.ServerClick
        Dim resultText As String = ""
        Dim newDocumentDate As Date
        Dim tmpDate As Date
        Try
            ' New Date throws for impossible dates, such as day 31 in a 30-day month. The save
            ' then ends with an alert.
            newDocumentDate = New Date(CInt(RdoDocs_DdlYear.SelectedValue), CInt(RdoDocs_DdlMonth.SelectedValue), CInt(RdoDocs_DdlDay.SelectedValue))
        Catch ex As Exception
            ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('!! ตรวจสอบการเลือกวันที่รับใหม่อีกครั้ง');", True)
            Exit Sub
        End Try

        ' The invoice date is used only when day, month and year are all chosen. Otherwise tmpDate
        ' is Nothing, the minimum Date, which the future-date check below never rejects.
        If CInt(RdoDues_DdlDay.SelectedValue) > -1 And CInt(RdoDues_DdlMonth.SelectedValue) > -1 And CInt(RdoDues_DdlYear.SelectedValue) > -1 Then
            Try

                tmpDate = New Date(CInt(RdoDues_DdlYear.SelectedValue), CInt(RdoDues_DdlMonth.SelectedValue), CInt(RdoDues_DdlDay.SelectedValue))
            Catch ex As Exception
                ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('!! ตรวจสอบการเลือก InvoiceDate ใหม่อีกครั้ง');", True)
                Exit Sub
            End Try
        Else
            tmpDate = Nothing
        End If

        ' An invoice date later than today is refused before anything is loaded or saved.
        If tmpDate > Now.Date Then
            ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('!! ตรวจสอบการเลือก InvoiceDate ใหม่อีกครั้ง ระบบไม่อนุญาตให้รับ Invoice ล่วงหน้าได้.');", True)

            Exit Sub
        End If

        Dim docID As Integer = 0
        Dim docShopID As Integer = 0
        ' With no Action, or Action 1, the IDs come from the hidden fields set during the earlier
        ' load; other Actions read them from the query. LoadRequestDocument and the finish button
        ' use the same rule.
        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            docID = hdfDocumentID.Value
            docShopID = hdfDocumentShopID.Value
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                docID = CInt(Request.QueryString("DocumentID"))
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                docShopID = CInt(Request.QueryString("DocumentShopID"))
            End If
        End If

        Dim deliveryOther As Decimal = 0
        ' Non-numeric delivery text is saved as 0.
        If IsNumeric(txtDeliveryOther.Text) Then
            deliveryOther = txtDeliveryOther.Text
        End If

        If LoadNewDocument(docShopID, docID, 0, 0, resultText) Then

            ' Single quotes and equals signs are removed from the note, the invoice reference and
            ' both totals before saving. The totals are then converted to Decimal, which throws if
            ' the remaining text is not numeric. The supplier invoice reference is passed as the
            ' invoice number.
            If SaveDocument(newDocumentDate, txtNote.Text.Replace("'", "").Replace("=", ""), txtSuppliceInvoiceRef.Text.Replace("'", "").Replace("=", ""), tmpDate, txtSuppliceInvoiceRef.Text.Replace("'", "").Replace("=", ""), txtBeforVAT.Text.Replace("'", "").Replace("=", ""), txtIncludeVAT.Text.Replace("'", "").Replace("=", ""), deliveryOther, resultText) Then
                Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)

            Else
                msgResponse.Text = resultText

            End If

        End If
    End Sub

    ''' <summary>
    ''' Reloads the displayed document and approves it. Success reopens it as Action 2; failure
    ''' shows the reason.
    ''' </summary>
    Protected Sub btnAppove_ServerClick(sender As Object, e As EventArgs) Handles btnAppove.ServerClick
        Dim resultText As String = ""
        If LoadRequestDocument(resultText) Then
            If ApproveDocument(docData, resultText) Then
                Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
            Else
                msgResponse.Text = resultText
            End If
        End If
    End Sub

    Protected Sub btnCancelDocment_ServerClick(sender As Object, e As EventArgs) Handles btnCancelDocment.ServerClick
        Dim resultText As String = ""
        If LoadRequestDocument(resultText) Then
            If CancelDocment(docData, resultText) Then
                Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
            Else
                msgResponse.Text = resultText
            End If
        End If
    End Sub

    ''' <summary>
    ''' Load the receipt that the page shows, found as btnSave finds it.
    ''' </summary>
    Function LoadRequestDocument(ByRef resultText As String) As Boolean
        Dim docID As Integer = 0
        Dim docShopID As Integer = 0
        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            docID = hdfDocumentID.Value
            docShopID = hdfDocumentShopID.Value
        Else
            docID = CInt(Request.QueryString("DocumentID"))
            docShopID = CInt(Request.QueryString("DocumentShopID"))
        End If
        Return LoadNewDocument(docShopID, docID, 0, 0, resultText)
    End Function

    Protected Sub ddlVendorGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlVendorGroup.SelectedIndexChanged
        ' The second argument has no effect, because ShowVendor looks up the group's own shop.
        ShowVendor(CInt(ddlVendorGroup.SelectedValue), InvId)
    End Sub

    Protected Sub btnSeachDocument_ServerClick(sender As Object, e As EventArgs) Handles btnSeachDocument.ServerClick
        Dim openDocumentPOlist As String = ""
        ' Only this button passes ROPOAction from the field (2). The create and print buttons pass
        ' 1.
        openDocumentPOlist = "window.open('SearchDocument.aspx?RequestFormID=ReceiveFromPO_New&DocumentTypeID=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "&ROPOAction=" & ROPOAction & "','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
        Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", openDocumentPOlist, True)
    End Sub

    Protected Sub txtCode_TextChanged(sender As Object, e As EventArgs) Handles txtCode.TextChanged
        InitailMaterialInControl(FocusControl.Code)
    End Sub

    ''' <summary>
    ''' Saves from the edit panel. Quantity comes from txtAmount (0 when not numeric) and the unit
    ''' from ddlUnit. Price, discounts and VAT type come from the hidden fields that ShowReport
    ''' filled for the line. Action 2 adds a line, Action 3 updates the edited line, and any other
    ''' Action does nothing.
    ''' </summary>
    Protected Sub btnSaveMaterial_ServerClick(sender As Object, e As EventArgs) Handles btnSaveMaterial.ServerClick
        Dim resultText As String = ""
        Dim amount As Decimal = 0
        Dim pricePerUnit As Decimal = 0
        Dim discountPercent As Decimal = 0
        Dim discountAmount As Decimal = 0
        Dim canReceiveAmount As Decimal = 0
        If IsNumeric(txtAmount.Text) Then
            amount = CDec(txtAmount.Text)
        End If
        pricePerUnit = CDec(hdfPricePerUnit.Value)
        discountPercent = CDec(hdfDiscountPercent.Value)
        discountAmount = CDec(hdfDiscountAmount.Value)
        Dim vatType As Integer = CInt(hdfVATType.Value)

        Try
            If CInt(Request.QueryString("Action")) = 2 Then
                If AddMaterialInDocDetial(CInt(hdfMaterialID.Value), amount, CInt(ddlUnit.SelectedValue), pricePerUnit, discountAmount, discountPercent, vatType, resultText) Then
                    Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('" & resultText & "');", True)
                    Response.Redirect("../default.aspx?a=1&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID"))

                End If

            ElseIf CInt(Request.QueryString("Action")) = 3 Then
                ' Over-receive limit: allowed = (percent + 100) / 100 × the line's PO amount. With
                ' 10 percent and 50 ordered, 55 is allowed and 56 is refused. A negative percent
                ' skips both the check and the update.
                If CDbl(hdfCanReceiveAmountUpToPercent.Value) >= 0 Then
                    canReceiveAmount = (CDbl(hdfCanReceiveAmountUpToPercent.Value) + 100) / 100 * CDbl(hdfComparePOAmount.Value)
                    If amount > canReceiveAmount Then
                        ClientScript.RegisterStartupScript(Me.GetType(), "myalert", "alert('ระบบไม่อนุญาตให้รับสินค้าเกิน " & CStr(hdfCanReceiveAmountUpToPercent.Value) & " % ของจำนวนสั่งซื้อ');", True)
                        txtAmount.Focus()
                    Else
                        If UpdateMaterialInDocDetial(CInt(hdfIndexList.Value), CInt(hdfMaterialID.Value), amount, CInt(ddlUnit.SelectedValue), pricePerUnit, discountAmount, discountPercent, vatType, resultText) Then
                            Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                        Else
                            msgResponse.Text = resultText
                            Dim foundDoc As Boolean = False
                            CheckDocument(staffID, resultText, foundDoc, docData)
                            DisableButton(docData)
                            ShowReport(docData, FocusControl.Initail)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            msgResponse.Text = ex.Message
        End Try

    End Sub

    Protected Sub btnCancelMaterial_ServerClick(sender As Object, e As EventArgs) Handles btnCancelMaterial.ServerClick
        Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
    End Sub

    ''' <summary>
    ''' Collects DocDetailIDs from the posted chk boxes, which ASP.NET joins with commas: '12,15'
    ''' becomes {12, 15}, with the array grown one slot per value. It deletes them for Action 2 or
    ''' 3. Success reopens the document as Action 2; failure shows the reason with the working
    ''' document.
    ''' </summary>
    Protected Sub btnDelete_ServerClick(sender As Object, e As EventArgs) Handles btnDelete.ServerClick

        Dim chkindex As String = ""
        Dim selIdx As Integer()
        Dim resultText As String = ""
        chkindex = Request.Form("chk")
        If chkindex <> "" Then
            If chkindex.IndexOf(",") >= 0 Then
                Dim strArray() As String = chkindex.Split(","c)
                selIdx = New Integer() {}
                For idx As Integer = 0 To strArray.Length - 1
                    ReDim Preserve selIdx(selIdx.Length)
                    selIdx(selIdx.Length - 1) = CInt(strArray(idx))
                Next idx
            Else
                selIdx = New Integer() {}
                ReDim Preserve selIdx(selIdx.Length)
                ' A single ticked box has no comma, so it yields a one-element array.
                selIdx(selIdx.Length - 1) = CInt(chkindex)
            End If
        End If
        If selIdx IsNot Nothing AndAlso selIdx.Count > 0 Then
            If CInt(Request.QueryString("Action")) = 2 Then
                If DeleteMaterialInDocDetail(selIdx, resultText) Then
                    Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    msgResponse.Text = resultText
                    Dim foundDoc As Boolean = False
                    CheckDocument(staffID, resultText, foundDoc, docData)
                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)
                End If
            ElseIf CInt(Request.QueryString("Action")) = 3 Then
                If DeleteMaterialInDocDetail(selIdx, resultText) Then
                    Response.Redirect("ReceiveFromPO_New.aspx?Action=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url)
                Else
                    msgResponse.Text = resultText
                    Dim foundDoc As Boolean = False

                    CheckDocument(staffID, resultText, foundDoc, docData)
                    DisableButton(docData)
                    ShowReport(docData, FocusControl.Initail)
                End If
            End If
        End If
    End Sub

    Protected Sub btnCreateDocument_ServerClick(sender As Object, e As EventArgs) Handles btnCreateDocument.ServerClick
        Dim openDocumentPOlist As String = ""
        openDocumentPOlist = "window.open('SearchDocument.aspx?RequestFormID=ReceiveFromPO_New&DocumentTypeID=2&DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "&ROPOAction=1','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
        Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", openDocumentPOlist, True)
    End Sub

    ''' <summary>
    ''' Opens the receive-purchase report in a new window for the current document IDs.
    ''' </summary>
    Protected Sub btnPrint_ServerClick(sender As Object, e As EventArgs) Handles btnPrint.ServerClick
        Dim openDocumentPOlist As String = ""
        openDocumentPOlist = "window.open('Report/CRReportReceivePurchase_Sysaria.aspx?DocumentID=" & hdfDocumentID.Value & "&DocumentShopID=" & hdfDocumentShopID.Value & pms_url & "&ROPOAction=1','_blank','location=1,status=1,scrollbars=1,width=980,height=600')"
        Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", openDocumentPOlist, True)
    End Sub

    ''' <summary>
    ''' Closing a PO requires a note. The document IDs come from the hidden fields or the query,
    ''' following the same rule as btnSave.
    ''' </summary>
    Protected Sub btnFinishDocument_Click(sender As Object, e As EventArgs) Handles btnFinishDocument.Click

        Dim resultText As String = ""
        Dim docID As Integer = 0
        Dim docShopID As Integer = 0

        If txtNote.Text = "" Then
            Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "KEY", "alert('กรุณาระบบหมายเหตุในการปิด PO');", True)
            txtNote.Focus()
            Exit Sub
        End If

        If Request.QueryString("Action") Is Nothing Or Request.QueryString("Action") = 1 Then
            docID = hdfDocumentID.Value
            docShopID = hdfDocumentShopID.Value
        Else
            If Not Request.QueryString("DocumentID") Is Nothing Then
                docID = CInt(Request.QueryString("DocumentID"))
            End If
            If Not Request.QueryString("DocumentShopID") Is Nothing Then
                docShopID = CInt(Request.QueryString("DocumentShopID"))
            End If
        End If
        If LoadNewDocument(docShopID, docID, 0, 0, resultText) Then
            ' After FinishPODocumentDataFromRO succeeds, the referenced PO's remark is replaced by
            ' one parenthesised string. It joins the old remark, fixed text, the current time as
            ' dd-MM-yyyy HH:mm, more fixed text and the note. Each close therefore wraps the
            ' previous remark in another pair of parentheses. Rows(0) requires the PO row to
            ' exist.
            If FinishDocument(docData, resultText) Then
                Dim dt As New DataTable
                Dim RemarkRef As String = ""

                dt = objDB.List("select * from document where documentid=" & docData.MainDocument.DocumentRefID & " and shopid=" & docData.MainDocument.DocumentRefShopID, objCnn)
                If Not IsDBNull(dt.Rows(0)("remark")) Then
                    RemarkRef = CStr(dt.Rows(0)("remark"))
                End If
                ' The old remark and the note both pass through MySqlHelper.EscapeString before
                ' being placed inside the quoted SQL literal.
                objDB.sqlExecute("update document set remark='(" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(RemarkRef) & " วันที่ " & Date.Now.ToString("dd-MM-yyyy HH:mm", InvC) & " ปิด PO เนื่องจาก: " & MySql.Data.MySqlClient.MySqlHelper.EscapeString(txtNote.Text.Replace("'", "")) & ")' where documentid=" & docData.MainDocument.DocumentRefID & " and shopid=" & docData.MainDocument.DocumentRefShopID, objCnn)

                ' ?0=0 gives pms_url, which starts with '&', a query string to attach to.
                Response.Redirect("../default.aspx?0=0" & pms_url)

            End If
        End If
    End Sub

End Class
