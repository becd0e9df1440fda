Namespace POSInventoryPOROModule
    ''' <summary>
    ''' One document type of a transfer group, with its name in the module's language.
    ''' </summary>
    Public Class DocumentTypeFromTransferGroup_Data
        Public DocumentTypeID As Integer
        Public DocumentTypeName As String
    End Class

    Public Class POSInventoryPOROModule
        ''' <summary>
        ''' The connection stays the caller's; the module only runs commands on it, with langID
        ''' choosing the names.
        ''' </summary>
        Private objCnn As MySqlConnection
        Private langID As Integer

        Public Sub New(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer, ByVal InvId As Integer, ByVal langID As Integer)
            Me.objCnn = objCnn
            Me.langID = langID
        End Sub

        'One entry a transfer group in each list: its request, form, transfer and back document types
        Public Sub TransferGroup_ListAllTransferGroupDocument(ByVal ListTitle As List(Of DocumentTypeFromTransferGroup_Data), _
                                                             ByVal ListForm As List(Of DocumentTypeFromTransferGroup_Data), _
                                                             ByVal ListDetail As List(Of DocumentTypeFromTransferGroup_Data), _
                                                             ByVal ListBack As List(Of DocumentTypeFromTransferGroup_Data), _
                                                             ByRef RefDocuNo_List As String)
            ' The order matches the query's column pairs: list i takes columns 2i and 2i+1. So
            ' ListTitle gets the request type, ListForm the form, ListDetail the transfer type and
            ' ListBack the back type.
            Dim Lists() As List(Of DocumentTypeFromTransferGroup_Data) = {ListTitle, ListForm, ListDetail, ListBack}
            Dim docData As DocumentTypeFromTransferGroup_Data
            Dim i As Integer
            ' A group is left out of every list if any of its four types has no name in langID, so
            ' the four lists stay in step.
            Dim objCmd As New MySqlCommand("SELECT g.RequestDocumentTypeID, r.DocumentTypeName, g.FormDocumentTypeID, f.DocumentTypeName, " & _
                "g.TransferDocumentTypeID, t.DocumentTypeName, g.BackDocumentTypeID, b.DocumentTypeName FROM transfergroup g " & _
                "JOIN documenttype r ON r.DocumentTypeID = g.RequestDocumentTypeID AND r.LangID = @LangID " & _
                "JOIN documenttype f ON f.DocumentTypeID = g.FormDocumentTypeID AND f.LangID = @LangID " & _
                "JOIN documenttype t ON t.DocumentTypeID = g.TransferDocumentTypeID AND t.LangID = @LangID " & _
                "JOIN documenttype b ON b.DocumentTypeID = g.BackDocumentTypeID AND b.LangID = @LangID " & _
                "ORDER BY g.TransferGroupID", objCnn)
            objCmd.Parameters.AddWithValue("@LangID", langID)
            ' Reset so the ByRef output holds only this call's IDs.
            RefDocuNo_List = ""
            Using objReader As MySqlDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    ' The lists are appended to, not cleared, and the n-th entry each one gets in
                    ' this call belongs to the same transfer group.
                    For i = 0 To Lists.Length - 1
                        docData = New DocumentTypeFromTransferGroup_Data
                        docData.DocumentTypeID = objReader.GetInt32(i * 2)
                        docData.DocumentTypeName = objReader.GetString(i * 2 + 1)
                        Lists(i).Add(docData)
                    Next
                    ' Joins the request type IDs in group order with commas: request types 101 and
                    ' 201 give "101,201", and no groups give an empty string.
                    If RefDocuNo_List <> "" Then RefDocuNo_List &= ","
                    RefDocuNo_List &= objReader.GetInt32(0)
                End While
            End Using
        End Sub
    End Class
End Namespace
