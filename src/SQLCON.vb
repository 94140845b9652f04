''' <summary>
''' Each instance holds a new, unopened connection built from the Security connection string.
''' </summary>
Public Class SQLCON
    Public SqlCon As New SqlConnection(ConfigurationManager.ConnectionStrings("Security").ConnectionString)
End Class
