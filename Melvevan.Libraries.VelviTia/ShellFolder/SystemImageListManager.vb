Imports System.Windows.Forms

Namespace ShellFolder
''' <summary>
''' Provides methods for getting the system image list from the shell
''' </summary>
''' <remarks></remarks>
Public Class SystemImageListManager
    ' constants required for gettign the system image list handle
    ' from the shell
    Private Const LVM_FIRST As Integer = &H1000
    Private Const LVM_SETIMAGELIST As Integer = (LVM_FIRST + 3)

    'image list types
    Private Const LVSIL_NORMAL As Integer = 0
    Private Const LVSIL_SMALL As Integer = 1
    Private Const LVSIL_STATE As Integer = 2

    Private Const TV_FIRST As Integer = &H1100
    Private Const TVM_SETIMAGELIST As Integer = (TV_FIRST + 9)

    'image list types
    Private Const TVSIL_NORMAL As Integer = 0
    Private Const TVSIL_STATE As Integer = 2

    ''' <summary>
    ''' get the handle of the system's small image list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property hSmallImageList() As System.IntPtr
        Get
            Dim hImgSmall As System.IntPtr = IntPtr.Zero ' the handle to the system image list
            Dim fi As ShellDll.SHFILEINFO
            ' These flags differ from those in hLargeImageList only in the lowest bit. The call's
            ' return value is used as the image list handle, and IntPtr.Zero means the call
            ' failed.
            Dim uFlags As Integer = &H4011

            ' get the system image list
            hImgSmall = ShellDll.SHGetFileInfo(".txt", 128, fi, ShellDll.cbFileInfo, uFlags)

            ' The handle is returned without being released, and each read makes a fresh shell
            ' call.
            Return hImgSmall
        End Get
    End Property
    ''' <summary>
    ''' Retrieves the handle to the system's large image list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property hLargeImageList() As System.IntPtr
        Get
            Dim hImgLarge As System.IntPtr = IntPtr.Zero ' the handle to the system image list
            Dim fi As ShellDll.SHFILEINFO
            Dim uFlags As Integer = &H4010

            'icon retrieval code
            hImgLarge = ShellDll.SHGetFileInfo(".txt", 128, fi, ShellDll.cbFileInfo, uFlags)

            Return hImgLarge
        End Get
    End Property
    ' sets a listview to use the system image list
    ''' <summary>
    ''' sets a listview to use the specified system image list
    ''' </summary>
    ''' <param name="listView"></param>
    ''' <param name="forLargeIcons">specifies whether the large system image list should be used. Set to False if you want to use the small image list</param>
    ''' <param name="forStateImages">specifies whether the state image list is to be set. pass in trtue you want to set the state image list or false if you want to use either the large or small system image list
    ''' </param>
    ''' <remarks></remarks>
    Public Shared Sub SetListViewImageList(ByVal listView As ListView, ByVal forLargeIcons As Boolean, ByVal forStateImages As Boolean)
        Dim wParam As Integer = LVSIL_NORMAL
        Dim lParam As IntPtr = IntPtr.Zero

        If forLargeIcons Then
            lParam = hLargeImageList
        Else
            wParam = LVSIL_SMALL
            lParam = hSmallImageList
        End If

        ' This changes only the slot. The list sent is still the large or small one chosen above.
        If forStateImages Then
            wParam = LVSIL_STATE
        End If

        ' Reading Handle creates the control's window if it does not exist yet.
        ShellDll.SendMessage(listView.Handle, LVM_SETIMAGELIST, wParam, lParam)
    End Sub
    ''' <summary>
    ''' sets a treeview to use the specified system image list
    ''' </summary>
    ''' <param name="treeView"></param>
    ''' <param name="forStateImages">specifies whether the state image list is to be set. pass in trtue you want to set the state image list or false if you want to use either the large or small system image list
    ''' </param>
    ''' <remarks></remarks>
    Public Shared Sub SetTreeViewImageList(ByVal treeView As TreeView, ByVal forStateImages As Boolean)
        Dim wParam As Integer = TVSIL_NORMAL

        If forStateImages Then
            wParam = TVSIL_STATE
        End If

        ' Tree views always get the small list, whatever the slot.
        ShellDll.SendMessage(treeView.Handle, TVM_SETIMAGELIST, wParam, hSmallImageList)
    End Sub
    ''' <summary>
    ''' sets a control to use the specified system image list
    ''' </summary>
    ''' <param name="oControl"></param>
    ''' <param name="forStateImages">specifies whether the state image list is to be set. pass in trtue you want to set the state image list or false if you want to use either the large or small system image list
    ''' </param>
    ''' <remarks></remarks>
    Public Shared Sub SetGenericImageList(ByVal oControl As Control, ByVal forStateImages As Boolean)
        Dim wParam As Integer = TVSIL_NORMAL

        If forStateImages Then
            wParam = TVSIL_STATE
        End If

        ' The tree-view message is sent whatever the control type, so only controls that handle
        ' TVM_SETIMAGELIST respond to it.
        ShellDll.SendMessage(oControl.Handle, TVM_SETIMAGELIST, wParam, hSmallImageList)
    End Sub
End Class
End Namespace
