Namespace Passwordstate

    Public NotInheritable Class Crypto

        ''' <summary>Each character of text XOR the key's character at that place (the key repeated), as two hex digits.</summary>
        Public Shared Function XOREncryption(key As String, text As String) As String
            Dim result As New StringBuilder()
            For i As Integer = 0 To text.Length - 1
                result.Append((AscW(text(i)) Xor AscW(key(i Mod key.Length))).ToString("X2"))
            Next
            Return result.ToString()
        End Function
    End Class

End Namespace
