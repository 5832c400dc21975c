' Wraps the shell's SHGetFileInfo lookup to get four things for one path: an icon, an image list
' index, a type name or a display name. Each shared method builds its own flag word, fills a fresh
' SHFILEINFO and reads one field of it, and the methods share no state between calls. Both icon
' methods free the icon handle the shell returns, so a caller never holds a raw handle.
Namespace ShellFolder
Public Class Info

    ' Frees an icon handle that the shell created.
    Private Declare Auto Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Starts from &amp;H100, and each True option ORs in one more bit. GetBigIcon adds nothing
    ''' when True, while False adds &amp;H1, so a call with no options passes &amp;H101 and one with
    ''' only GetOpenIcon passes &amp;H103.
    ''' </summary>
    Public Shared Function GetIcon(ByVal sFullName As String, Optional ByVal GetOpenIcon As Boolean = False, Optional ByVal GetSelectedIcon As Boolean = False, Optional ByVal GetLinkIcon As Boolean = False, Optional ByVal GetBigIcon As Boolean = False) As Drawing.Icon

        Dim dwAttr, uFlags As Integer
        Dim shfi As New ShellDll.SHFILEINFO
        Dim Ico As System.Drawing.Icon = Nothing

        uFlags = &H100
        dwAttr = 0
        shfi = New ShellDll.SHFILEINFO

        If GetSelectedIcon Then uFlags = uFlags Or &H10000
        If GetOpenIcon = True Then uFlags = uFlags Or &H2
        If GetLinkIcon = True Then uFlags = uFlags Or &H8000
        If GetBigIcon = True Then uFlags = uFlags Or &H0 Else uFlags = uFlags Or &H1

        ShellDll.SHGetFileInfo(sFullName, dwAttr, shfi, ShellDll.cbFileInfo, uFlags)

        ' A failed lookup leaves hIcon zero, so the caller gets Nothing. The caller gets a copy
        ' that owns its own handle, and the shell's handle is destroyed.
        If Not shfi.hIcon = IntPtr.Zero Then
            Ico = CType(System.Drawing.Icon.FromHandle(shfi.hIcon).Clone, System.Drawing.Icon)
            DestroyIcon(shfi.hIcon)
        End If

        Return Ico

    End Function

    ''' <summary>
    ''' Starts from &amp;H4100 and ORs in &amp;H1 at the call, so a call with no options passes
    ''' &amp;H4101 and GetSelectedIcon alone gives &amp;H14101. The return value of SHGetFileInfo is
    ''' not checked before iIcon is returned.
    ''' </summary>
    Public Shared Function GetIconIndex(ByVal sFullName As String, Optional ByVal GetOpenIcon As Boolean = False,
                                        Optional ByVal GetSelectedIcon As Boolean = False, Optional ByVal GetLinkIcon As Boolean = False) As Integer

        '----------------------------------------------------------------------------------------------------------
        'VARIABLES :
        '----------------------------------------------------------------------------------------------------------
        Dim uFlags As Integer
        Dim shfi As New ShellDll.SHFILEINFO
        '----------------------------------------------------------------------------------------------------------
        'PROCEDURE :
        '----------------------------------------------------------------------------------------------------------
        uFlags = &H4000 Or &H100


        If GetSelectedIcon Then uFlags = uFlags Or &H10000
        If GetOpenIcon = True Then uFlags = uFlags Or &H2
        If GetLinkIcon = True Then uFlags = uFlags Or &H8000

        shfi = New ShellDll.SHFILEINFO


        ShellDll.SHGetFileInfo(sFullName, Nothing, shfi, ShellDll.cbFileInfo, uFlags Or &H1)
        ' Only the index is wanted; the icon handle that &H100 makes the shell create is freed.
        If Not shfi.hIcon = IntPtr.Zero Then DestroyIcon(shfi.hIcon)
        Return shfi.iIcon

    End Function

    ''' <summary>
    ''' Passes Nothing as the attributes and a single flag, then returns the type name field without
    ''' checking the call's result.
    ''' </summary>
    Public Shared Function GetFileType(ByVal sFullName As String) As String
        Dim shfi As New ShellDll.SHFILEINFO
        ShellDll.SHGetFileInfo(sFullName, Nothing, shfi, ShellDll.cbFileInfo, &H400)
        Return shfi.szTypeName
    End Function
    ''' <summary>
    ''' Like GetFileType, but with its own single flag, and it returns the display name field.
    ''' </summary>
    Public Shared Function GetDisplayName(ByVal sFullName As String) As String
        Dim shfi As New ShellDll.SHFILEINFO
        ShellDll.SHGetFileInfo(sFullName, Nothing, shfi, ShellDll.cbFileInfo, &H200)
        Return shfi.szDisplayName
    End Function
End Class
End Namespace
