'The start page: keeps the staff's name in Session("StaffName"), as the login of the full application does, and shows the menu
Public Class _Default
    Inherits System.Web.UI.Page

    Private objDB As New POSControl.CDBUtil

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objCnn As MySqlConnection = objDB.EstablishConnection()
        Dim objCmd As New MySqlCommand("SELECT StaffName FROM staff WHERE StaffID = @StaffID", objCnn)
        objCmd.Parameters.AddWithValue("@StaffID", Request.QueryString("StaffID"))
        Session("StaffName") = objCmd.ExecuteScalar()
        objCnn.Close()
    End Sub
End Class
