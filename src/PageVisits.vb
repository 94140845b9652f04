''' <summary>
''' Inserts one PageVisits row per call, holding the page name, the IP and the database server's
''' current time, passed as parameters, and closes the connection even if the insert fails.
''' </summary>
Public Class PageVisits
    Public Sub PageRegister(ByVal PageName As String, ByVal IP As String)
        Dim SQl As New SQLCON
        Dim cmd As New SqlCommand("Insert Into PageVisits (PageName,IP,VisitDate) Values (@PageName,@IP,GETDATE())", SQl.SqlCon)
        cmd.Parameters.AddWithValue("@PageName", PageName)
        cmd.Parameters.AddWithValue("@IP", IP)
        SQl.SqlCon.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            SQl.SqlCon.Close()
        End Try
    End Sub
End Class
