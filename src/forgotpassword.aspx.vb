Imports System.Drawing
Imports System.Data.SqlClient

Partial Public Class Admin_Forgotpassword
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These starting objects are replaced inside GetPassword on every call.
    ''' </summary>
    Dim SQl As New SQLCON
    Dim cmd As New SqlClient.SqlCommand
    Dim Sdr As SqlDataReader
    Dim BI As BaseInfo
    Dim CH As CreateHtml
    Dim SE As SendEmail
    Dim PV As PageVisits


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PV = New PageVisits()
        If Session(Me.Page.Title) Is Nothing Then
            Session(Me.Page.Title) = "off"
            PV.PageRegister(Me.Page.Title, Request.UserHostAddress)
        End If
    End Sub
    Protected Sub imgBtnSend_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtnSend.Click
        BI = New BaseInfo()
        BI.Load()
        SE = New SendEmail()
        CH = New CreateHtml()
        ' GetPassword runs twice, once for this check and again for the split, so there are two
        ' queries against the same row.
        If Not (GetPassword(txtUserName.Text).ToString = "Error") Then
            ' The parts follow GetPassword's order: 0 FullName, 1 Email, 2 Password, 3 RegDate. If
            ' a field contains "^", the later parts shift to higher indexes.
            Dim split As String() = GetPassword(txtUserName.Text).ToString.Split("^"c)
            ' The success text is set before Sender runs. The mail goes to split(1), and its body
            ' comes from the ForgotPassword.htm template, found under the application path plus
            ' "..\Email\".
            lblMessage.ForeColor = Color.Green
            lblMessage.Text = "Your account info was sent to email address below <Br /> <br />" & Server.HtmlEncode(txtUserName.Text) & " <br /> <br />" & _
                "Please check your mail box."
            'Sending Email.
            SE.Sender(BI.ContactUsEmail, BI.ContactDisplay, BI.ContactUsPass, split(1), CH.CreateForgotenPassword(Server.MapPath(Request.ApplicationPath) & "..\Email\ForgotPassword.htm", split(0), split(1), split(2), split(3)), BI.ForgottenPasswordSubject, "")
        Else
            lblMessage.ForeColor = Color.Red
            lblMessage.Text = "This username is not valid on ower database<br /> <br />Please try again."
        End If
    End Sub
    ''' <summary>
    ''' The parameter and return value are untyped, so callers use ToString. It returns "Error" when
    ''' no active member has this Email, and an empty string when UserName is Nothing.
    ''' </summary>
    Function GetPassword(ByVal UserName) 'Return = FullName ^ Email ^ Password ^ RegDate , Active = True
        Dim Pass As String = String.Empty
        If Not (UserName Is Nothing) Then
            SQl = New SQLCON
            cmd = New SqlCommand
            cmd.Connection = SQl.SqlCon
            cmd.CommandText = "Select FullName,Email,Password,RegDate From Members Where Email=@Email And Active='True'"
            cmd.Parameters.AddWithValue("@Email", CStr(UserName))
            ' Open runs before the Try, so an open failure reaches the caller without going
            ' through Finally.
            SQl.SqlCon.Open()
            Try
                Dim Sdr As SqlDataReader = cmd.ExecuteReader()
                If Sdr.Read() Then
                    ' DBNull.ToString gives an empty string, so a null column becomes an empty
                    ' part between the "^" separators.
                    Pass = Sdr.Item(0).ToString + "^" + Sdr.Item(1).ToString + "^" + Sdr.Item(2).ToString + "^" + Sdr.Item(3).ToString
                Else
                    Pass = "Error"
                End If
            Finally
                SQl.SqlCon.Close()
            End Try
        End If
        GetPassword = Pass
    End Function
End Class
