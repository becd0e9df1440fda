'The start page: keeps the staff's name and role in Session("StaffName") and Session("StaffRoleID"), as the login of the full application does, and shows the menu
Public Class _Default
    Inherits System.Web.UI.Page

    Private objDB As New POSControl.CDBUtil

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objCnn As MySqlConnection = objDB.EstablishConnection()
        Dim objCmd As New MySqlCommand("SELECT StaffName FROM staff WHERE StaffID = @StaffID", objCnn)
        objCmd.Parameters.AddWithValue("@StaffID", Request.QueryString("StaffID"))
        Session("StaffName") = objCmd.ExecuteScalar()
        objCmd.CommandText = "SELECT StaffRoleID FROM staff WHERE StaffID = @StaffID"
        Session("StaffRoleID") = objCmd.ExecuteScalar()
        objCnn.Close()
    End Sub
End Class
