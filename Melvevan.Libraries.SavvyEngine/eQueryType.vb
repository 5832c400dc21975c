''' <summary>
''' Integer-backed query kinds, with None as the zero default value.
''' </summary>
Public Enum eQueryType As Integer
    None = 0
    FolderExists = 1
    FileExists = 2
    FolderCount = 3
    FileCount = 4
    FolderSize = 5
    FileSize = 6
End Enum
