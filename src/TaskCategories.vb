Public NotInheritable Class TaskCategories

    ''' <summary>
    ''' The task's categories as the list view groups them: split at the program's category
    ''' separator, trimmed, empty parts dropped.
    ''' </summary>
    Public Shared Function GetCategories(ByVal task As Microsoft.WindowsMobile.PocketOutlook.Task) As List(Of String)
        Return (From part In Split(task.Categories, StringTable.dv(-2135735428)) Let category = Trim(part) Where category.Length > 0 Select category).ToList()
    End Function

End Class
