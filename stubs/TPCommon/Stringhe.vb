''' <summary>
''' Stand-in for the maker's TPCommon.Stringhe: the reversible encoding of the stored password and of
''' the permission flags.
''' </summary>
Public Class Stringhe

    Public Shared Function Encode(Testo As String) As String
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(If(Testo, String.Empty)))
    End Function

    Public Shared Function Decode(Testo As String) As String
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(If(Testo, String.Empty)))
    End Function

End Class
