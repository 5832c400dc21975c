''' <summary>
''' The map manager and persistence of the main window's canvas, created when it loads.
''' </summary>
Module mGlobals
    Public g_oMapMan As cMapManager
    Public g_oMapPersistence As cMapPersistence
End Module
