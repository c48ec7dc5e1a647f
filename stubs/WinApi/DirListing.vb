' Stand-in for VB's Dir as Windows answers it: NTFS lists a folder in name order, and under Mono
' VB's own Dir gives the order the Linux file system keeps. Dir(PathName) collects every name that
' FileSystem.Dir gives for that pattern and hands them back sorted as NTFS sorts them
' (case-insensitive ordinal); Dir() gives the next one, and "" after the last.
Module DirListing
    Private Names As New Queue(Of String)

    Function Dir(PathName As String, Optional Attributes As FileAttribute = FileAttribute.Normal) As String
        Dim found As New List(Of String)
        Dim name = FileSystem.Dir(PathName, Attributes)
        Do While name <> ""
            found.Add(name)
            name = FileSystem.Dir()
        Loop
        found.Sort(StringComparer.OrdinalIgnoreCase)
        Names = New Queue(Of String)(found)
        Return Dir()
    End Function

    Function Dir() As String
        If Names.Count = 0 Then Return ""
        Return Names.Dequeue()
    End Function
End Module
