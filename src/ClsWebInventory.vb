Namespace ClsWebInventory
    ''' <summary>
    ''' One productlevel row that the role may use, as ListShop fills it.
    ''' </summary>
    Public Class Shop_Data
        Public ProductLevelID As Integer
        Public ProductLevelName As String
    End Class

    Public Class PropertyValue_Data
        ''' <summary>
        ''' Both flags stay 0 when the property table has no row, because GetPropertyValue then sets
        ''' nothing.
        ''' </summary>
        Public HasTemplateFeature As Integer
        Public HasPrefinishFeature As Integer
    End Class

    Public Class PermissionItem_Data
        Public PermissionItemID As Integer
        Public PermissionItemName As String
        Public PermissionItemURL As String
    End Class

    Public Class PermissionGroup_Data
        Public PermissionGroupID As Integer
        Public PermissionGroupName As String
        ''' <summary>
        ''' Created empty with the group, so PermissionItemData can add items without a null check.
        ''' </summary>
        Public PermissionItem As New List(Of PermissionItem_Data)
    End Class

    Public Class Shops

        'The inventories of the role, as a list and as XML
        Public Shared Sub InventoryDefault(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, _
                                           ByVal ShopList As List(Of Shop_Data), ByRef xmlInvenPro_Output As String)
            Dim i As Integer
            ' Appends to the caller's list rather than replacing it, so the XML below also holds
            ' any shops the caller had already put there.
            ShopList.AddRange(ListShop(objCnn, staffRoleID, 0))
            xmlInvenPro_Output = "<Inventory>"
            For i = 0 To ShopList.Count - 1
                ' Only the name is escaped, since the ID is an integer: shop 1 named "Main & Co"
                ' gives <Shop ProductLevelID="1" ProductLevelName="Main &amp; Co" />, and an empty
                ' list yields <Inventory></Inventory>.
                xmlInvenPro_Output &= "<Shop ProductLevelID=""" & ShopList.Item(i).ProductLevelID & """ ProductLevelName=""" & _
                    System.Security.SecurityElement.Escape(ShopList.Item(i).ProductLevelName) & """ />"
            Next
            xmlInvenPro_Output &= "</Inventory>"
        End Sub

        Public Shared Function GetInventoryView(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal InvId As Integer, ByVal staffRoleID As Integer) As List(Of Shop_Data)
            ' Gives the role's shop with ID InvId, or an empty list when the role lacks it; InvId
            ' 0 gives all of them.
            Return ListShop(objCnn, staffRoleID, InvId)
        End Function

        'InvId 0: every inventory of the role
        Private Shared Function ListShop(ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal InvId As Integer) As List(Of Shop_Data)
            Dim ShopList As New List(Of Shop_Data)
            Dim shop As Shop_Data
            ' One statement serves both cases, because @InvId = 0 makes the second test true for
            ' every row. Ordering by ID keeps the list and the XML in a stable order.
            Dim objCmd As New MySqlCommand("SELECT p.ProductLevelID, p.ProductLevelName FROM productlevel p " & _
                "JOIN staffroleinventory s ON s.ProductLevelID = p.ProductLevelID " & _
                "WHERE s.StaffRoleID = @StaffRoleID AND (@InvId = 0 OR p.ProductLevelID = @InvId) ORDER BY p.ProductLevelID", objCnn)
            objCmd.Parameters.AddWithValue("@StaffRoleID", staffRoleID)
            objCmd.Parameters.AddWithValue("@InvId", InvId)
            ' The reader is closed before returning, because a MySQL connection holds only one
            ' open reader and later commands on objCnn would otherwise fail.
            Using objReader As MySqlDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    shop = New Shop_Data
                    shop.ProductLevelID = objReader.GetInt32(0)
                    shop.ProductLevelName = objReader.GetString(1)
                    ShopList.Add(shop)
                End While
            End Using
            Return ShopList
        End Function

        Public Shared Function GetPropertyValue(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As PropertyValue_Data
            Dim setting As New PropertyValue_Data
            ' Only the first row of property is read, and any further rows are ignored.
            Dim objCmd As New MySqlCommand("SELECT HasTemplateFeature, HasPrefinishFeature FROM property", objCnn)
            Using objReader As MySqlDataReader = objCmd.ExecuteReader()
                If objReader.Read() Then
                    setting.HasTemplateFeature = objReader.GetInt32(0)
                    setting.HasPrefinishFeature = objReader.GetInt32(1)
                End If
            End Using
            Return setting
        End Function
    End Class

    Public Class Permission

        'The permitted items of the role by group, names in langID
        Public Shared Function PermissionItemData(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffRoleID As Integer, ByVal langID As Integer) As List(Of PermissionGroup_Data)
            Dim Permission As New List(Of PermissionGroup_Data)
            Dim group As PermissionGroup_Data = Nothing
            Dim item As PermissionItem_Data
            ' Both joins filter on LangID, so an item or group with no row in that language is
            ' dropped. Ordering by group ID puts each group's items next to each other, which the
            ' grouping below relies on.
            Dim objCmd As New MySqlCommand("SELECT g.PermissionGroupID, g.PermissionGroupName, i.PermissionItemID, i.PermissionItemName, i.PermissionItemURL " & _
                "FROM staffrolepermission s " & _
                "JOIN permissionitem i ON i.PermissionItemID = s.PermissionItemID AND i.LangID = @LangID " & _
                "JOIN permissiongroup g ON g.PermissionGroupID = i.PermissionGroupID AND g.LangID = @LangID " & _
                "WHERE s.StaffRoleID = @StaffRoleID ORDER BY g.PermissionGroupID, i.PermissionItemID", objCnn)
            objCmd.Parameters.AddWithValue("@StaffRoleID", staffRoleID)
            objCmd.Parameters.AddWithValue("@LangID", langID)
            Using objReader As MySqlDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    ' A new group starts whenever the group ID changes: rows (3,a), (3,b), (5,c)
                    ' give group 3 with a and b, then group 5 with c. The first row always starts
                    ' a group, so group is never Nothing at the Add below.
                    If group Is Nothing OrElse group.PermissionGroupID <> objReader.GetInt32(0) Then
                        group = New PermissionGroup_Data
                        group.PermissionGroupID = objReader.GetInt32(0)
                        group.PermissionGroupName = objReader.GetString(1)
                        Permission.Add(group)
                    End If
                    item = New PermissionItem_Data
                    item.PermissionItemID = objReader.GetInt32(2)
                    item.PermissionItemName = objReader.GetString(3)
                    item.PermissionItemURL = objReader.GetString(4)
                    group.PermissionItem.Add(item)
                End While
            End Using
            ' Empty when the role has no permitted item in that language.
            Return Permission
        End Function
    End Class
End Namespace
