'Requests the start page through nginx (after ./start) and checks the menu's HTML
Public Class MenuTests
    Private Shared ReadOnly Client As New System.Net.Http.HttpClient()
    Private Const Query As String = "LangID=1&StaffID=1&StaffRoleID=1&InvenID=1"
    Private Const Item As String = "<a class=""icon-action-newdoc"" href=""/inventory/item.aspx?id="

    Private Shared Function GetPage(ByVal strQuery As String) As String
        Return Client.GetStringAsync("http://127.0.0.1:8080/inventory/default.aspx?" & strQuery).Result
    End Function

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
        Assert.Contains(Item & "15048&" & Query & "&DocumentTypeID=201"" target=""_blank"">Kitchen Request</a>", html)
        Assert.Contains(Item & "15001&" & Query & """ >Stock Count</a>", html)
    End Sub
End Class
