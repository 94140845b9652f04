Imports System.Data.SqlClient

Partial Public Class Admin_Default
    Inherits System.Web.UI.Page
    Dim SQl As SQLCON
    Dim cmd As SqlClient.SqlCommand
    Dim Sdr As SqlDataReader
    Dim PV As PageVisits

#Region "Page Load"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PV = New PageVisits()
        ' The page title is the session key, so PageRegister is called only on the first load of
        ' this page in each session; the stored "off" only marks it as seen.
        If Session(Me.Page.Title) Is Nothing Then
            Session(Me.Page.Title) = "off"
            PV.PageRegister(Me.Page.Title, Request.UserHostAddress)
        End If

        ' Page_Load runs before the click handler, so every postback resets Reading to "False" and
        ' only a password match in that same click can set it back to "True".
        If IsPostBack Then Session("Reading") = "False"
        txtUserName.Focus()
    End Sub
#End Region

#Region "Login"
    Protected Sub imgBtnLogin_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgBtnLogin.Click
        ' If either box is empty, the prompt is shown and no database call is made.
        If txtUserName.Text = "" Or txtPassword.Text = "" Then
            lblError.Text = "Please enter your Username and Password."
            txtUserName.Focus()
        Else
            Try
                SQl = New SQLCON
                cmd = New SqlCommand
                cmd.Connection = SQl.SqlCon
                cmd.CommandText = "Exec UserLogin @UserName"
                ' The typed user name goes through FileSecurity.Code with 23 before the lookup, so
                ' it matches only names stored in that same coded form.
                cmd.Parameters.AddWithValue("@UserName", FileSecurity.Code(txtUserName.Text, 23))
                SQl.SqlCon.Open()
                Sdr = cmd.ExecuteReader()
                If Sdr.Read() Then
                    ' Column index 3 of the UserLogin row is decoded with the same 23 and compared
                    ' with the typed password.
                    If txtPassword.Text = FileSecurity.DeCode(Sdr.Item(3), 23) Then
                        txtUserName.Text = String.Empty
                        txtPassword.Text = String.Empty
                        lblError.Visible = False
                        ' A match only sets the flag; the redirect waits until Finally has closed
                        ' the connection.
                        Session("Reading") = "True"
                    Else
                        SQl.SqlCon.Close()
                        lblError.Visible = True
                        lblError.Text = "Invalid Username or Password."
                    End If
                Else
                    lblError.Text = "Invalid Username or Password."
                    lblError.Visible = True
                End If
            Catch ex As Exception
                SQl.SqlCon.Close()
                'Error Handeling
                'Writing Exception in Seesion
                Session("Error") = "Error Code: 1<br/>" & ex.ToString
                Session("ErrorPage") = Me.Page.Title
                'Redirect To ErrorPage.Aspx
                Response.Redirect("ErrorPage.Aspx")
                'Error Handeling
            Finally
                SQl.SqlCon.Close()
            End Try
        End If
        ' The redirect sits outside the Try because Response.Redirect ends the request by
        ' throwing, which the general Catch would otherwise take as a login error.
        If Session("Reading") = "True" Then
            Response.Redirect("Default.aspx")
        End If
    End Sub
#End Region

End Class
