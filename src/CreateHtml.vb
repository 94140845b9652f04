''' <summary>
''' Reads the template file and replaces every [FullName], [Email], [Password] and [RegDate] marker
''' with the given values, returning the resulting text.
''' </summary>
Public Class CreateHtml
    Public Function CreateForgotenPassword(ByVal Template As String, ByVal FullName As String, ByVal Email As String, ByVal Password As String, ByVal RegDate As String) As String
        Return IO.File.ReadAllText(Template).Replace("[FullName]", FullName).Replace("[Email]", Email).Replace("[Password]", Password).Replace("[RegDate]", RegDate)
    End Function
End Class
