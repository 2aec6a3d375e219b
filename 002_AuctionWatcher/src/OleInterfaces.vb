Imports System.Runtime.InteropServices

''' <summary>
''' The OLE container interfaces through which BrowserWrapper becomes the browser's client site.
''' Only the members that BrowserWrapper calls or implements are declared.
''' </summary>
<ComImport(), Guid("00000118-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Public Interface IOleClientSite
    Sub SaveObject()
    Sub GetMoniker(ByVal dwAssign As Integer, ByVal dwWhichMoniker As Integer, <MarshalAs(UnmanagedType.Interface)> ByRef ppmk As Object)
    Sub GetContainer(<MarshalAs(UnmanagedType.Interface)> ByRef ppContainer As Object)
    Sub ShowObject()
    Sub OnShowWindow(ByVal fShow As Boolean)
    Sub RequestNewObjectLayout()
End Interface

<ComImport(), Guid("00000112-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Public Interface IOleObject
    Sub SetClientSite(ByVal pClientSite As IOleClientSite)
End Interface

<ComImport(), Guid("B196B288-BAB4-101A-B69C-00AA00341D07"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Public Interface IOleControl
    Sub OnAmbientPropertyChange(ByVal dispID As Integer)
End Interface
