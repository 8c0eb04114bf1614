''' <summary>
''' The program's strings are hidden from a reader, so this is a stand-in: each id gives a
''' placeholder that names it, for example "#-2135736058". Nothing here decodes them.
''' </summary>
Public NotInheritable Class StringTable

    Public Shared Function dv(ByVal id As Integer) As String
        Return "#" & id
    End Function

End Class
