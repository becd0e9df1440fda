'Requests the start page through nginx (after ./start) and checks the menu's HTML
Public Class MenuTests
    ''' <summary>
    ''' One shared client serves every page request of every test.
    ''' </summary>
    Private Shared ReadOnly Client As New System.Net.Http.HttpClient()
    ''' <summary>
    ''' Query string of the default request; Link also embeds it in each expected href, since the
    ''' menu copies it into its item links.
    ''' </summary>
    Private Const Query As String = "LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"
    ''' <summary>
    ''' Start of every expected item link, up to the item ID.
    ''' </summary>
    Private Const Item As String = "<a class=""icon-action-newdoc"" href=""/inventory/item.aspx?id="

    Private Const Blank As String = "target=""_blank"""
    ''' <summary>
    ''' Goes straight to the database, not through the page, to change settings and count sessions.
    ''' </summary>
    Private Const Connection As String = "Server=127.0.0.1;Database=inventory;Uid=inventory;Pwd=inventory;SslMode=None"

    Private Shared Function GetPage(ByVal strQuery As String) As String
        ' Blocks on the request; a failed request or an error status makes .Result throw, which
        ' fails the test.
        Return Client.GetStringAsync("http://127.0.0.1:8080/inventory/default.aspx?" & strQuery).Result
    End Function

    Private Shared Function Link(ByVal itemID As Integer, ByVal strDocument As String, ByVal strTarget As String, ByVal strName As String) As String
        ' Link(15001, "", "", "Stock Count") gives the prefix, then
        ' 15001&LangID=1&StaffID=1&StaffRoleID=1&InvenID=1" >Stock Count</a>; an empty target
        ' still leaves the space before >.
        Return Item & itemID & "&" & Query & strDocument & """ " & strTarget & ">" & strName & "</a>"
    End Function

    ''' <summary>
    ''' With no WHERE clause, the update sets the flags on every property row.
    ''' </summary>
    Private Shared Sub SetProperty(ByVal template As Integer, ByVal prefinish As Integer)
        Using objCnn As New MySqlConnection(Connection)
            objCnn.Open()
            Dim objCmd As New MySqlCommand("UPDATE property SET HasTemplateFeature = @Template, HasPrefinishFeature = @Prefinish", objCnn)
            objCmd.Parameters.AddWithValue("@Template", template)
            objCmd.Parameters.AddWithValue("@Prefinish", prefinish)
            objCmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub HeaderShowsVersionStaffAndInventory()
        Dim html As String = GetPage(Query)
        Assert.Contains(">Inventory Version: 1.0.0.0<", html)
        Assert.Contains(">Login: Somchai<", html)
        Assert.Contains(">Inventory Name: Main Store<", html)
    End Sub

    <Fact>
    Public Sub LogoutAndHomeLinksCarryTheQueryInTheLanguage()
        Dim html As String = GetPage(Query)
        Assert.Contains("href=""/inventory/Logout.aspx?a=0&amp;LangID=1&amp;StaffID=1&amp;StaffRoleID=1&amp;InvenID=1"" target=""_top"">Logout</a>", html)
        Assert.Contains("<a id=""home"" href=""/inventory/default.aspx?a=1&" & Query & """ >Home</a>", html)
        html = GetPage("LangID=2&StaffID=1&StaffRoleID=1&InvenID=1")
        Assert.Contains(""">ออกจากระบบ</a>", html)
        Assert.Contains(""" >กลับหน้าหลัก</a>", html)
    End Sub

    <Fact>
    Public Sub MenuListsGroupsAndExpandsDocumentTypes()
        Dim html As String = GetPage(Query)
        Assert.Contains("<li class=""node""><a>Purchasing</a><ul style=""width: 150px;"">", html)
        Assert.Contains(Link(15048, "&DocumentTypeID=201", Blank, "Kitchen Request"), html)
        ' Stock Count carries no document type and no target.
        Assert.Contains(Link(15001, "", "", "Stock Count"), html)
    End Sub

    'HasTemplateFeature must be 1; HasPrefinishFeature anything but 0
    <Fact>
    Public Sub FeatureSettingsShowTheirItems()
        Dim html As String
        Dim id As Integer
        Try
            ' Template on and prefinish off: the four template items must show and the two
            ' prefinish items must not.
            SetProperty(1, 0)
            html = GetPage(Query)
            For Each id In {15057, 18000, 15110, 15111}
                ' The trailing & keeps id=15057 from matching a longer ID such as 150570.
                Assert.Contains("id=" & id & "&", html)
            Next
            Assert.DoesNotContain("id=15096&", html)
            Assert.DoesNotContain("id=15200&", html)
            ' Value 2 checks both sides of the rule at once: it hides the template items and shows
            ' the prefinish ones.
            SetProperty(2, 2)
            html = GetPage(Query)
            For Each id In {15057, 18000, 15110, 15111}
                Assert.DoesNotContain("id=" & id & "&", html)
            Next
            Assert.Contains(Link(15096, "", "", "Prefinish"), html)
            Assert.Contains(Link(15200, "", Blank, "Prefinish Report"), html)
        Finally
            ' Restores both features even after a failed assertion, since other tests expect the
            ' template items.
            SetProperty(1, 1)
        End Try
    End Sub

    'Transfer group 1 has the document types 101 to 104 (Store ...), group 2 201 to 204 (Kitchen ...)
    <Fact>
    Public Sub DocumentTypesExpandOneLinkATransferGroup()
        Dim html As String = GetPage(Query)
        Dim names() As String = {"Store", "Kitchen"}
        Dim g As Integer
        Dim n As Integer
        For g = 0 To 1
            ' n is 100 for Store and 200 for Kitchen; n+1 is the request type, n+3 the transfer
            ' type and n+4 the return type, so Kitchen Request is 201.
            n = (g + 1) * 100
            Assert.Contains(Link(15047, "&DocumentTypeID=" & n + 3 & "&RequestDocumentTypeID=" & n + 1, Blank, names(g) & " Transfer"), html)
            Assert.Contains(Link(15048, "&DocumentTypeID=" & n + 1, Blank, names(g) & " Request"), html)
            Assert.Contains(Link(15068, "&DocumentTypeID=" & n + 1 & "&RequestDocumentTypeID=" & n + 1, Blank, "Prepare " & names(g) & " Request"), html)
            Assert.Contains(Link(15079, "&DocumentTypeID=" & n + 4 & "&RequestDocumentTypeID=" & n + 1 & "&TranferDocumentTypeID=" & n + 3, Blank, names(g) & " Return"), html)
            ' The agent links use the fixed types 46 and 47, and only the request type follows the
            ' group.
            Assert.Contains(Link(15119, "&DocumentTypeID=46&RequestDocumentTypeID=" & n + 1, Blank, "Send to Agent"), html)
            Assert.Contains(Link(15120, "&DocumentTypeID=47&RequestDocumentTypeID=" & n + 1 & "&TranferDocumentTypeID=46", Blank, "Agent Goods Out"), html)
        Next
        ' With inventory 2, the prepare link 15068 does not appear.
        Assert.DoesNotContain("id=15068&", GetPage("LangID=1&StaffID=1&StaffRoleID=1&InvenID=2"))
        ' With LangID 2, the same menu is named in the second language.
        Assert.Contains(">รอบใบขอเบิกคลัง</a>", GetPage("LangID=2&StaffID=1&StaffRoleID=1&InvenID=1"))
    End Sub

    'Group 24 holds 15130 and 15097
    <Fact>
    Public Sub PlainItemsAndGroup24OpenInTheSameWindow()
        Dim html As String = GetPage(Query)
        ' Old Order carries the fixed types 6 and 17 and, like group 24's Stock Report, no target.
        Assert.Contains(Link(15130, "&DocumentTypeID=6&RequestDocumentTypeID=17", "", "Old Order"), html)
        Assert.Contains(Link(15097, "", "", "Stock Report"), html)
        Assert.Contains(Link(15056, "", "", "Receive"), html)
        Assert.Contains(Link(15057, "", "", "Template"), html)
        Assert.Contains(Link(18000, "", "", "Template List"), html)
    End Sub

    <Fact>
    Public Sub RoleAndLanguageChooseInventoryAndNames()
        ' With InvenID 2, the header shows an empty inventory name.
        Assert.Contains(">Inventory Name: <", GetPage("LangID=1&StaffID=1&StaffRoleID=1&InvenID=2"))
        Dim html As String = GetPage("LangID=2&StaffID=1&StaffRoleID=1&InvenID=1")
        Assert.Contains("<a>จัดซื้อ</a>", html)
        Assert.Contains(">ตรวจนับสินค้า</a>", html)
        Assert.Contains(">ใบขอเบิกครัว</a>", html)
        'Staff 2 has role 2: a role edited in the address bar gives no more
        html = GetPage("LangID=1&StaffID=2&StaffRoleID=1&InvenID=1")
        Assert.Contains(">Inventory Name: <", html)
        Assert.Contains("<div id=""Menu_navMenu""></div>", html)
    End Sub

    'Each load gives its connection back, so the application holds one at most
    <Fact>
    Public Sub MenuGivesItsConnectionBack()
        Dim i As Integer
        ' Twenty loads: if each one kept its connection, the count below would be far above one.
        For i = 1 To 20
            GetPage(Query)
        Next
        Using objCnn As New MySqlConnection(Connection)
            objCnn.Open()
            ' The test's own connection is excluded, leaving only the ones the application holds.
            Dim objCmd As New MySqlCommand("SELECT COUNT(*) FROM information_schema.PROCESSLIST WHERE USER = 'inventory' AND ID <> CONNECTION_ID()", objCnn)
            Assert.True(objCmd.ExecuteScalar() <= 1)
        End Using
    End Sub

    'The defaults are LangID 1, StaffID 2 and StaffRoleID 2; role 2 has no permitted item, so no menu
    <Fact>
    Public Sub MissingOrNonNumericIDsKeepTheDefaults()
        ' StaffID x is not numeric, and LangID and StaffRoleID are missing, so the expected Logout
        ' link carries the defaults.
        Dim html As String = GetPage("StaffID=x&InvenID=1")
        Assert.Contains("Logout.aspx?a=0&amp;LangID=1&amp;StaffID=2&amp;StaffRoleID=2&amp;InvenID=1"" target=""_top"">Logout</a>", html)
        Assert.Contains("<div id=""Menu_navMenu""></div>", html)
    End Sub
End Class
