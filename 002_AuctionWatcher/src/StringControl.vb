''' <summary>
''' Pulls out the text between two markers and trims a string up to a marker. GetBetween returns the
''' text after the first key1 and before the next key2, or "" when it finds nothing. GetBetween2
''' also cuts src, passed ByRef, so that it starts at that key2, which lets repeated calls walk
''' through a page.
''' </summary>
Public Class StringControl
    Public Shared Function GetBetween(ByVal src As String, ByVal key1 As String, ByVal key2 As String) As String
        Dim keyIndex As Integer = src.IndexOf(key1)
        If keyIndex = -1 Then
            Return ""
        End If
        Dim startIndex As Integer = keyIndex + key1.Length
        Dim endIndex As Integer = src.IndexOf(key2, startIndex)
        ' Adjacent keys leave nothing between them and give "".
        If startIndex <> -1 And endIndex > startIndex Then
            Return src.Substring(startIndex, endIndex - startIndex)
        End If
        Return ""
    End Function
    Public Shared Function GetBetween2(ByRef src As String, ByVal key1 As String, ByVal key2 As String) As String
        Dim keyIndex As Integer = src.IndexOf(key1)
        If keyIndex = -1 Then
            Return ""
        End If
        Dim startIndex As Integer = keyIndex + key1.Length
        Dim endIndex As Integer = src.IndexOf(key2, startIndex)
        If startIndex <> -1 And endIndex > startIndex Then
            GetBetween2 = src.Substring(startIndex, endIndex - startIndex)
            ' src now starts at key2, so the next call finds only a later key1.
            src = src.Substring(endIndex)
            Exit Function
        End If
        Return ""
    End Function
    Public Shared Function DeleteHead(ByRef src As String, ByVal key1 As String) As String
        If src.IndexOf(key1) <> -1 Then
            src = src.Substring(src.IndexOf(key1) + key1.Length)
        End If
        Return src
    End Function
    Public Shared Function DeleteHead2(ByRef src As String, ByVal key1 As String) As String
        If src.IndexOf(key1) <> -1 Then
            ' Cuts just one character into key1, so the rest of key1 stays at the head of src.
            src = src.Substring(src.IndexOf(key1) + 1)
        End If
        Return src
    End Function
End Class
