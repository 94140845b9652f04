''' <summary>
''' Reads the first row of the BaseInfo table into its four public fields: sender address, display
''' name, mail password and reminder subject. If the table is empty the fields keep their previous
''' values, and the connection is closed even when reading throws.
''' </summary>
Public Class BaseInfo
    Public ContactUsEmail, ContactDisplay, ContactUsPass, ForgottenPasswordSubject As String
    Public Sub Load()
        Dim SQl As New SQLCON
        Dim cmd As New SqlCommand("Select ContactUsEmail,ContactDisplay,ContactUsPass,ForgottenPasswordSubject From BaseInfo", SQl.SqlCon)
        SQl.SqlCon.Open()
        Try
            Dim Sdr As SqlDataReader = cmd.ExecuteReader()
            If Sdr.Read() Then
                ContactUsEmail = Sdr.Item(0).ToString
                ContactDisplay = Sdr.Item(1).ToString
                ContactUsPass = Sdr.Item(2).ToString
                ForgottenPasswordSubject = Sdr.Item(3).ToString
            End If
        Finally
            SQl.SqlCon.Close()
        End Try
    End Sub
End Class
