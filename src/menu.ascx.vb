Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Diagnostics

Imports MySql.Data.MySqlClient

Imports POSInventoryPOROModule
Imports pRoMiSeLanguage
Imports POSMySQL
Imports ClsWebInventory

''' <summary>
''' Code-behind for a user control that builds the site's navigation bar for the current staff
''' member and inventory. It also fills the header labels for version, login name and inventory
''' name, and sets the logout link, all from one open MySQL connection held for the request.
''' </summary>
Public Class UserControl_Menu
    Inherits System.Web.UI.UserControl

    Protected WithEvents staffAccess As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents DllVersionText As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents ShopName As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents hlLogOut As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents navMenu As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Database helper; every data call in Page_Load goes through it, together with objCnn.
    ''' </summary>
    Private objDB As New POSControl.CDBUtil
    ''' <summary>
    ''' Replaced in Page_Load by the connection that objDB opens; Page_Unload closes whichever
    ''' connection this field holds at that point.
    ''' </summary>
    Private objCnn As New MySqlConnection
    Private InvC As System.Globalization.CultureInfo = _
        System.Globalization.CultureInfo.InvariantCulture
    ''' <summary>
    ''' Defaults to 1 but is always overwritten from the InvenID query value in Page_Load.
    ''' </summary>
    Private InvId As Integer = 1
    ''' <summary>
    ''' The value 1 selects the English labels below; any other value selects the Thai ones.
    ''' </summary>
    Private langID As Integer = 1
    ''' <summary>
    ''' Default staff and role IDs, used only when the query string or session supplies no value.
    ''' </summary>
    Private staffID As Integer = 2
    Private staffRoleID As Integer = 2
    Private ListLangData As New List(Of Language_Data)
    ''' <summary>
    ''' Query-string suffix carrying language, staff, role and inventory; it is appended to every
    ''' menu link so each target page receives the same context.
    ''' </summary>
    Private pms_url As String = ""

    Private docData As DocumentTypeFromTransferGroup_Data
    Private objInv As POSInventoryPOROModule.POSInventoryPOROModule

    ''' <summary>
    ''' Feature flags read from the database; HasTemplateFeature and HasPrefinishFeature decide
    ''' whether some menu items are shown.
    ''' </summary>
    Private ReceiveSetting As New PropertyValue_Data

    ''' <summary>
    ''' Opens the connection, resolves the request context, reads inventory, permission and
    ''' document-type data, then writes the whole menu as one HTML string into navMenu. Every later
    ''' step needs objCnn, so the connection must be opened first.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        objCnn = objDB.EstablishConnection()

        ' LangID and StaffID replace their defaults only when present and numeric, so a missing or
        ' malformed value leaves 1 and 2 in place.
        If Request.QueryString("LangID") IsNot Nothing And IsNumeric(Request.QueryString("LangID")) Then
            langID = Request.QueryString("LangID")
        End If

        If Request.QueryString("StaffID") IsNot Nothing And IsNumeric(Request.QueryString("StaffID")) Then
            staffID = Request.QueryString("StaffID")
        End If

        ' The role comes from the session rather than the query string, so it survives across
        ' pages without being passed in the URL.
        If Session("StaffRoleID") IsNot Nothing Then
            staffRoleID = Session("StaffRoleID")
        End If

        Dim i As Integer
        Dim inventoryVersionInfo As FileVersionInfo
        Dim st_ProductLevelName As String = ""
        Dim xmlInvenPro_Output As String = ""
        Dim ShopList As List(Of Shop_Data)
        Dim InventoryViews As List(Of Shop_Data)
        Dim j As Integer
        Dim Permission As List(Of ClsWebInventory.PermissionGroup_Data)


        Dim PermissionGenneralTitle As List(Of DocumentTypeFromTransferGroup_Data)
        Dim PermissionGenneralDetail As List(Of DocumentTypeFromTransferGroup_Data)

        Dim ListTranferGroupTypeFormData As List(Of DocumentTypeFromTransferGroup_Data)
        Dim docIndex As Integer

        Dim strQuery As String
        strQuery = ""

        ShopList = New List(Of Shop_Data)
        ' Loads the shops visible to this role into ShopList and an XML output string; neither
        ' result is read later in this method.
        ClsWebInventory.Shops.InventoryDefault(objDB, objCnn, staffRoleID, ShopList, xmlInvenPro_Output)

        ' Unlike LangID and StaffID, InvenID is assigned without a presence or numeric check.
        InvId = Request.QueryString("InvenID")

        InventoryViews = New List(Of Shop_Data)
        InventoryViews = ClsWebInventory.Shops.GetInventoryView(objDB, objCnn, InvId, staffRoleID)

        ' Finds the entry whose ProductLevelID equals the requested inventory and keeps its name
        ' for the header; if nothing matches, the header shows an empty name.
        If InventoryViews.Count > 0 Then
            For j = 0 To InventoryViews.Count - 1
                If InventoryViews.Item(j).ProductLevelID = InvId Then
                    st_ProductLevelName = InventoryViews.Item(j).ProductLevelName
                    Exit For
                End If
            Next
        End If
        Permission = New List(Of ClsWebInventory.PermissionGroup_Data)

        docData = New DocumentTypeFromTransferGroup_Data
        ' The inventory module is built with the resolved staff, inventory and language, so the
        ' document lists fetched from it further down depend on those values.
        objInv = New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, staffID, InvId, langID)
        ReceiveSetting = ClsWebInventory.Shops.GetPropertyValue(objDB, objCnn)

        Dim ListTranferGroupTypeFormDataBack As List(Of DocumentTypeFromTransferGroup_Data)

        Dim RefDocuNo_List As String
        Dim Ref_RowMaster As String

        PermissionGenneralTitle = New List(Of DocumentTypeFromTransferGroup_Data)
        PermissionGenneralDetail = New List(Of DocumentTypeFromTransferGroup_Data)
        ListTranferGroupTypeFormData = New List(Of DocumentTypeFromTransferGroup_Data)
        ListTranferGroupTypeFormDataBack = New List(Of DocumentTypeFromTransferGroup_Data)
        RefDocuNo_List = ""
        Ref_RowMaster = ""
        ' Example: LangID=1, StaffID=5, role 2 and InvenID=3 give
        ' "&LangID=1&StaffID=5&StaffRoleID=2&InvenID=3". Because it begins with "&", every URL
        ' built here places it after an existing "?" parameter or after the item URL from the
        ' database.
        Me.pms_url = "&LangID=" & langID & "&StaffID=" & staffID & "&StaffRoleID=" & staffRoleID & "&InvenID=" & Request.QueryString("InvenID")
        ' With application path "/inv" the logout link becomes "/inv/Logout.aspx?a=0&LangID=...".
        ' The "_top" target loads it in the whole browser window.
        hlLogOut.NavigateUrl = Request.ApplicationPath & "/Logout.aspx?a=0" & pms_url
        hlLogOut.Target = "_top"

        ' The version text comes from the file version of this DLL in the application's bin
        ' folder, not from the running assembly.
        Dim DllVersionPath As String = Request.PhysicalApplicationPath & "\bin\InventoryVersion.dll"
        inventoryVersionInfo = FileVersionInfo.GetVersionInfo(DllVersionPath)

        Me.DllVersionText.InnerHtml = "Inventory Version: " & inventoryVersionInfo.FileVersion()
        Me.staffAccess.InnerText = "Login: " & Session("StaffName")
        Me.ShopName.InnerText = "Inventory Name: " & st_ProductLevelName

        ' Fills four parallel document-type lists and a reference string through ByRef arguments.
        ' The menu cases below index these lists by one shared position, so they depend on the
        ' lists lining up entry for entry.
        objInv.TransferGroup_ListAllTransferGroupDocument(PermissionGenneralTitle _
                                                         , ListTranferGroupTypeFormData _
                                                         , PermissionGenneralDetail _
                                                         , ListTranferGroupTypeFormDataBack _
                                                         , RefDocuNo_List)

        ' Returns permission groups for this role, each with its permitted items; these drive the
        ' entire menu, so an empty result leaves navMenu empty.
        Permission = ClsWebInventory.Permission.PermissionItemData(objDB, objCnn, staffRoleID, langID)
        Dim strurl As String = ""
        Dim strtarget As String = ""
        Dim strHome As String = ""
        ' Chooses English or Thai labels for the Home and Logout links from langID.
        If langID = 1 Then
            strHome = "Home"
            hlLogOut.Text = "Logout"
        Else
            strHome = "กลับหน้าหลัก"
            hlLogOut.Text = "ออกจากระบบ"
        End If
        Ref_RowMaster = Request.Url.GetLeftPart(UriPartial.Authority) & Request.ApplicationPath

        If Permission.Count > 0 Then
            ' Output shape: ul#menu containing a Home node, then one node per permission group,
            ' each holding a nested ul of item links.
            strQuery &= "<ul id=""menu"">"
            strQuery &= "<li class=""node""><a id=""home"" href=""" & Request.ApplicationPath & "/default.aspx?a=1" & pms_url & """ >" & strHome & "</a></li>"
            For i = 0 To Permission.Count - 1
                ' The group name is an anchor with no href; it serves only as the heading of the
                ' nested list.
                strQuery &= "<li class=""node""><a>" & Permission.Item(i).PermissionGroupName & "</a>"
                'Long Menu
                strQuery &= "<ul style=""width: 150px;"">"
                ' A group with no items still gets its heading and an empty nested list.
                If Permission(i).PermissionItem.Count > 0 Then
                    For j = 0 To Permission.Item(i).PermissionItem.Count - 1
                        strtarget = ""
                        ' Default target: a new window for every item outside group 24, and for
                        ' item 15097 in any group. Several cases below reset it; for example 15097
                        ' falls into Case Else, which clears it again, so it opens in the same
                        ' window.
                        If (Permission.Item(i).PermissionGroupID <> 24) Or (Permission.Item(i).PermissionItem(j).PermissionItemID = 15097) Then
                            strtarget = "target=""_blank"""
                        End If
                        ' Most item IDs produce a single link, but the document-driven cases
                        ' produce one link per document type, so one permission can add several
                        ' entries.
                        Select Case Permission.Item(i).PermissionItem(j).PermissionItemID

                            ' Uses fixed DocumentTypeID 6 and RequestDocumentTypeID 17 instead of
                            ' values from the document lists.
                            Case 15130
                                'สั่งซื้อในระบบเดิม
                                strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url & "&DocumentTypeID=6&RequestDocumentTypeID=17"
                                strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"


                            ' Walks the Detail list, taking its ID and name, and takes
                            ' RequestDocumentTypeID from the Title entry at the same index, so
                            ' Title needs at least as many entries as Detail.
                            Case 15047
                                'สั่งซื้อ
                                For docIndex = 0 To PermissionGenneralDetail.Count - 1
                                    strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url & "&DocumentTypeID=" & PermissionGenneralDetail.Item(docIndex).DocumentTypeID & "&RequestDocumentTypeID=" & PermissionGenneralTitle.Item(docIndex).DocumentTypeID
                                    strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & PermissionGenneralDetail.Item(docIndex).DocumentTypeName & "</a></li>"
                                Next
                            ' One link per Title entry, carrying only that entry's DocumentTypeID.
                            Case 15048
                                'เบิกภายในระบบยาเคมี
                                For docIndex = 0 To PermissionGenneralTitle.Count - 1
                                    strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url & "&DocumentTypeID=" & PermissionGenneralTitle.Item(docIndex).DocumentTypeID
                                    strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & PermissionGenneralTitle.Item(docIndex).DocumentTypeName & "</a></li>"
                                Next
                            ' Shown only for inventory 1. The loop count comes from
                            ' ListTranferGroupTypeFormData while the values come from
                            ' PermissionGenneralTitle, so Title must have at least that many
                            ' entries. Here strHome is reused as a label prefix; the Home link was
                            ' already written, so this does not change it.
                            Case 15068
                                'หาสินค้าส่งคืนในระบบยาเคมี
                                If InvId = 1 Then
                                    For docIndex = 0 To ListTranferGroupTypeFormData.Count - 1
                                        If langID = 1 Then
                                            strHome = "Prepare "
                                        Else
                                            strHome = "รอบ"
                                        End If
                                        strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url & "&DocumentTypeID=" & PermissionGenneralTitle.Item(docIndex).DocumentTypeID & "&RequestDocumentTypeID=" & PermissionGenneralTitle.Item(docIndex).DocumentTypeID
                                        strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & strHome & PermissionGenneralTitle.Item(docIndex).DocumentTypeName & "</a></li>"
                                    Next
                                End If
                            ' Combines three lists at the same index: the Back list supplies the
                            ' document type and label, Title the request type, and Detail the
                            ' transfer type.
                            Case 15079
                                'ส่งสินค้าเข้าเก็บยาเคมี
                                For docIndex = 0 To PermissionGenneralDetail.Count - 1
                                    strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url & "&DocumentTypeID=" & ListTranferGroupTypeFormDataBack.Item(docIndex).DocumentTypeID & "&RequestDocumentTypeID=" & PermissionGenneralTitle.Item(docIndex).DocumentTypeID & "&TranferDocumentTypeID=" & PermissionGenneralDetail.Item(docIndex).DocumentTypeID
                                    strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & ListTranferGroupTypeFormDataBack.Item(docIndex).DocumentTypeName & "</a></li>"
                                Next

                            ' Shown only when HasTemplateFeature is exactly 1, and always opens in
                            ' the same window.
                            Case 15057
                                If ReceiveSetting.HasTemplateFeature = 1 Then
                                    strtarget = ""
                                    strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url

                                    strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"

                                End If
                            ' Same rule as 15057: only when HasTemplateFeature is 1, and in the
                            ' same window.
                            Case 18000
                                If ReceiveSetting.HasTemplateFeature = 1 Then
                                    strtarget = ""
                                    strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url

                                    strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"

                                End If
                            ' Fixed DocumentTypeID 46 with the request type from Title; one link
                            ' per Detail entry, all labelled with the permission item's own name.
                            Case 15119
                                'ระบู 'ส่งสินค้าเข้าตัวแทนขาย 'แบบใบสั่งสินค้าแฟรนไซน์ 'ใบส่งสนค้าเข้าร้าน+โปรโมชั่น'
                                For docIndex = 0 To PermissionGenneralDetail.Count - 1
                                    strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url & "&DocumentTypeID=46&RequestDocumentTypeID=" & PermissionGenneralTitle.Item(docIndex).DocumentTypeID
                                    strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"
                                Next
                            ' Like 15119 but with DocumentTypeID 47 and a fixed
                            ' TranferDocumentTypeID of 46; again one identically labelled link per
                            ' Detail entry.
                            Case 15120
                                'ใบส่งสินค้าเข้าตัวแทนขาย 'แบบใบสั่งสินค้าแฟรนไซน์ 'สินค้าออก'
                                For docIndex = 0 To PermissionGenneralDetail.Count - 1
                                    strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url & "&DocumentTypeID=47&RequestDocumentTypeID=" & PermissionGenneralTitle.Item(docIndex).DocumentTypeID & "&TranferDocumentTypeID=46"
                                    strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"
                                Next
                            ' Always shown, in the same window, with no extra document parameters.
                            Case 15056
                                strtarget = ""
                                strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url

                                strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"
                            ' Plain items: the URL is the item URL plus the context suffix, and
                            ' the target is cleared, so a new window comes only from the 15200
                            ' branch below.
                            Case Else
                                strurl = Request.ApplicationPath & "/" & Permission.Item(i).PermissionItem(j).PermissionItemURL & pms_url
                                strtarget = ""
                                Select Case Permission.Item(i).PermissionItem(j).PermissionItemID
                                    Case 15096
                                        ' Checks HasPrefinishFeature for any non-zero value,
                                        ' whereas the template checks require exactly 1.
                                        If ReceiveSetting.HasPrefinishFeature <> 0 Then
                                            strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"
                                        End If
                                    ' Shares the prefinish condition with 15096 but is the only
                                    ' Case Else item that opens in a new window.
                                    Case 15200
                                        If ReceiveSetting.HasPrefinishFeature <> 0 Then
                                            strtarget = "target=""_blank"""
                                            strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"
                                        End If
                                    ' Both IDs are listed only when HasTemplateFeature is 1.
                                    Case 15110, 15111
                                        If ReceiveSetting.HasTemplateFeature = 1 Then
                                            strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"
                                        End If
                                    Case Else
                                        strQuery &= "<li style=""width: 250px;""><a class=""icon-action-newdoc"" href=""" & strurl & """ " & strtarget & ">" & Permission.Item(i).PermissionItem(j).PermissionItemName & "</a></li>"
                                End Select
                        End Select

                    Next
                End If
                'End Long Menu
                strQuery &= "</ul>"

                strQuery &= "</li>"
            Next
            strQuery &= "</ul>"
        End If

        ' The menu is assigned as raw HTML, so it is inserted into the page as markup without
        ' encoding; if no permissions were returned, the string is empty.
        Me.navMenu.InnerHtml = strQuery

    End Sub

    ''' <summary>
    ''' Closes the connection opened in Page_Load once the control has finished rendering, so it is
    ''' not held past the request.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub
End Class
