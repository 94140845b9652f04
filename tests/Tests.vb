'Runs against the site started by ./start, from the repository's root.
Module Tests
    Const Site = "http://127.0.0.1:8080/"
    Dim Passed, Failed As Integer

    Sub Check(ByVal Name As String, ByVal Ok As Boolean)
        ' Both statements after Else belong to the single-line Else, so a name is printed only
        ' when its check fails.
        If Ok Then Passed += 1 Else Failed += 1 : Console.WriteLine("FAIL: " & Name)
    End Sub

    Function NewSession() As HttpClient
        ' Redirects are not followed, so tests can read the 302 status and Location header, and
        ' the handler keeps cookies, so one client acts as one browser session.
        Return New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
    End Function

    'Posts the page's form as a browser does when the image button is clicked; Fields are name, value pairs.
    Function Post(ByVal Session As HttpClient, ByVal Page As String, ByVal Button As String, ByVal ParamArray Fields() As String) As HttpResponseMessage
        ' A fresh GET supplies current hidden form values, and it also counts as a page visit.
        Dim Html = Session.GetStringAsync(Site & Page).Result
        ' An image button's click is posted as its name with .x and .y coordinates.
        Dim Form As New Dictionary(Of String, String) From {{Button & ".x", "1"}, {Button & ".y", "1"}}
        For Each Hidden In {"__VIEWSTATE", "__EVENTVALIDATION"}
            ' If a hidden field is absent, the failed match yields an empty value.
            Form(Hidden) = Regex.Match(Html, Hidden & """ value=""([^""]*)").Groups(1).Value
        Next
        ' Fields must come in name, value pairs, so {"txtUserName","u","txtPassword","p"} gives i
        ' = 0 and 2, and an odd count throws at Fields(i + 1).
        For i = 0 To Fields.Length - 1 Step 2
            Form(Fields(i)) = Fields(i + 1)
        Next
        Return Session.PostAsync(Site & Page, New FormUrlEncodedContent(Form)).Result
    End Function

    Function Text(ByVal Response As HttpResponseMessage) As String
        Return Response.Content.ReadAsStringAsync().Result
    End Function

    'Runs SQL on the site's database with @p0, @p1, ... set to Values.
    Function Sql(ByVal Command As String, ByVal ParamArray Values() As String) As Object
        Using Con As New SqlClient.SqlConnection("Data Source=127.0.0.1,1433;User ID=sa;Password=sa")
            Dim Cmd As New SqlClient.SqlCommand(Command, Con)
            For i = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Con.Open()
            ' Returns the first column of the first row, or Nothing for statements such as
            ' inserts.
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    Function Main() As Integer
        ' Tick-based names keep each run's user and e-mail distinct from earlier runs' rows.
        Dim Id = DateTime.Now.Ticks.ToString, User = "admin" & Id, Email = Id & "@example.com"
        Dim S = NewSession()

        Dim Visits = CInt(Sql("Select Count(*) From PageVisits"))
        For Each Page In {"Default.aspx", "forgotpassword.aspx", "Default.aspx", "forgotpassword.aspx"}
            S.GetStringAsync(Site & Page).Wait()
        Next
        ' Four visits to two distinct pages in one session should add exactly two rows.
        Check("a session's first visit to each page is logged once", CInt(Sql("Select Count(*) From PageVisits")) = Visits + 2)

        ' The admin's user name and password are stored after FileSecurity.Code with key 23.
        Sql("Insert Into Admins (FullName,UserName,Password) Values ('Admin',@p0,@p1)", FileSecurity.Code(User, 23), FileSecurity.Code("secret", 23))
        Dim R = Post(S, "Default.aspx", "imgBtnLogin", "txtUserName", User, "txtPassword", "secret")
        Check("login redirects", R.StatusCode = HttpStatusCode.Found AndAlso R.Headers.Location.ToString.EndsWith("/Default.aspx"))
        Check("empty login", Text(Post(S, "Default.aspx", "imgBtnLogin", "txtUserName", "", "txtPassword", "")).Contains("Please enter your Username and Password."))
        Check("wrong password", Text(Post(S, "Default.aspx", "imgBtnLogin", "txtUserName", User, "txtPassword", "wrong")).Contains("Invalid Username or Password."))

        ' The values fill the Members columns by position, so they depend on the table's column
        ' order.
        Sql("Insert Into Members Values ('Ann Lee',@p0,@p1,GETDATE(),'True')", Email, "pw" & Id)
        Check("reminder page", Text(Post(S, "forgotpassword.aspx", "imgBtnSend", "txtUserName", Email)).Contains("Please check your mail box."))
        ' Text after the last marker is the most recent message in the log.
        Dim Mail = IO.File.ReadAllText("mail.log").Split({"MESSAGE FOLLOWS"}, StringSplitOptions.None).Last
        For Each Line In {"From: ""Security"" <contact@localhost>", "To: " & Email, "Subject: Your account info", "Dear Ann Lee,", "Password: pw" & Id}
            Check("reminder mail: " & Line, Mail.Contains(Line))
        Next
        Check("unknown e-mail", Text(Post(S, "forgotpassword.aspx", "imgBtnSend", "txtUserName", "x" & Email)).Contains("not valid"))

        ' A new client starts a fresh session without the earlier login cookie.
        S = NewSession()
        S.GetStringAsync(Site & "Default.aspx").Wait()
        ' Stopping the stub database server makes the next login query fail.
        Process.Start("pkill", "-f stubs/tds.py").WaitForExit()
        R = Post(S, "Default.aspx", "imgBtnLogin", "txtUserName", User, "txtPassword", "secret")
        Check("database down shows the error page", R.Headers.Location.ToString.EndsWith("/ErrorPage.Aspx") AndAlso
              S.GetStringAsync(Site & "ErrorPage.Aspx").Result.Contains("Error Code: 1<br/>System.Data.SqlClient.SqlException"))

        Console.WriteLine(Passed & " passed, " & Failed & " failed")
        ' The exit code is 0 only when no check failed.
        Return If(Failed = 0, 0, 1)
    End Function
End Module
