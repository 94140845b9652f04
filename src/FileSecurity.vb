Public Class FileSecurity
    'Each character's code is XORed with the key, so coding twice gives the text back.
    Public Shared Function Code(ByVal Text As String, ByVal Key As Integer) As String
        Dim Result As String = String.Empty
        For Each C As Char In Text
            Result &= ChrW(AscW(C) Xor Key)
        Next
        Return Result
    End Function
    Public Shared Function DeCode(ByVal Text As String, ByVal Key As Integer) As String
        Return Code(Text, Key)
    End Function
End Class
