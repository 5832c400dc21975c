Namespace ShellFolder
Public Class Info

    Public Shared Function GetIcon(ByVal sFullName As String, Optional ByVal GetOpenIcon As Boolean = False, Optional ByVal GetSelectedIcon As Boolean = False, Optional ByVal GetLinkIcon As Boolean = False, Optional ByVal GetBigIcon As Boolean = False) As Drawing.Icon

        Dim dwAttr, uFlags As Integer
        Dim shfi As New ShellDll.SHFILEINFO
        Dim Ico As System.Drawing.Icon = Nothing

        ' &H100 (SHGFI_ICON) makes the shell return an icon handle in hIcon.
        uFlags = &H100
        dwAttr = 0
        shfi = New ShellDll.SHFILEINFO

        If GetSelectedIcon Then uFlags = uFlags Or &H10000
        If GetOpenIcon = True Then uFlags = uFlags Or &H2
        If GetOpenIcon = True Then uFlags = uFlags Or &H8000
        ' Small needs &H1 (SHGFI_SMALLICON); large needs no bit, since SHGFI_LARGEICON is zero.
        If GetBigIcon = True Then uFlags = uFlags Or &H0 Else uFlags = uFlags Or &H1

        ShellDll.SHGetFileInfo(sFullName, dwAttr, shfi, ShellDll.cbFileInfo, uFlags)

        ' A failed lookup leaves hIcon zero, so the caller gets Nothing.
        If Not shfi.hIcon = IntPtr.Zero Then
            Ico = System.Drawing.Icon.FromHandle(shfi.hIcon)
        End If

        Return Ico

    End Function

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
        If GetOpenIcon = True Then uFlags = uFlags Or &H8000

        shfi = New ShellDll.SHFILEINFO


        ' &H1 always selects the small list. If the call fails, iIcon stays 0, which is also a
        ' valid index.
        ShellDll.SHGetFileInfo(sFullName, Nothing, shfi, ShellDll.cbFileInfo, uFlags Or &H1)
        Return shfi.iIcon

    End Function

    Public Shared Function GetFileType(ByVal sFullName As String) As String
        Dim shfi As New ShellDll.SHFILEINFO
        ' &H400 (SHGFI_TYPENAME) fills szTypeName only.
        ShellDll.SHGetFileInfo(sFullName, Nothing, shfi, ShellDll.cbFileInfo, &H400)
        Return shfi.szTypeName
    End Function
    Public Shared Function GetDisplayName(ByVal sFullName As String) As String
        Dim shfi As New ShellDll.SHFILEINFO
        ' &H200 (SHGFI_DISPLAYNAME) fills szDisplayName only.
        ShellDll.SHGetFileInfo(sFullName, Nothing, shfi, ShellDll.cbFileInfo, &H200)
        Return shfi.szDisplayName
    End Function
End Class
End Namespace
