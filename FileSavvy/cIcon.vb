Imports System.Runtime.InteropServices

''' <summary>
''' Wraps the shell32 call that returns the icon the Windows shell shows for a given file path.
''' </summary>
Public Class cIcon
   'Constants that we need in the function call
   Private Const SHGFI_ICON = &H100
   Private Const SHGFI_SMALLICON = &H1
   Private Const SHGFI_LARGEICON = &H0
   'This structure will contain information about the file 
   Private Structure SHFILEINFO
      Public hIcon As IntPtr ' : icon 
      Public iIcon As Integer ' : icoIndex 
      Public dwAttributes As Integer ' : SFGAO_ flags 
      ''' <summary>
      ''' These fixed lengths match the shell's 260-character name buffer and 80-character type
      ''' buffer, and Marshal.SizeOf depends on them.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
      <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
   End Structure
   'The API call we will use.
   Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
   Private Declare Auto Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

   Private nIndex As Integer = 0

   ''' <summary>
   ''' Only SHGFI_ICON is passed, so the shell returns its default large icon. The caller gets a copy
   ''' that owns its own handle, and the shell's handle is destroyed. A failed lookup gives Nothing.
   ''' </summary>
   Public Shared Function GetIconFromFile(ByVal sFile As String) As Drawing.Icon
      '' Create an object of structure 
      Dim nRet As IntPtr
      Dim nResult As Drawing.Icon
      Dim fileInfo As SHFILEINFO
      fileInfo.szDisplayName = New String(vbNullChar, 260)
      fileInfo.szTypeName = New String(vbNullChar, 80)
      fileInfo = New SHFILEINFO
      '' Make a call to function SHGetFileInfo 
      nRet = SHGetFileInfo(sFile, 0, fileInfo, Runtime.InteropServices.Marshal.SizeOf(fileInfo), SHGFI_ICON)
      If nRet = IntPtr.Zero Then Return Nothing
      '' From the structure SHFILEINFO collect the Icon 
      nResult = CType(Drawing.Icon.FromHandle(fileInfo.hIcon).Clone, Drawing.Icon)
      DestroyIcon(fileInfo.hIcon)
      Return nResult
   End Function
End Class
