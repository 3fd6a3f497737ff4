' Tells the Windows shell via SHChangeNotify that file associations changed, so Explorer refreshes
' icons and the desktop.
Imports System.Threading.Thread

Module Desktop_aktualisieren

    Public Class WinApi
        Private Declare Auto Sub SHChangeNotify Lib "Shell32.dll" (ByVal wEventID As Integer, ByVal uFlags As Integer, ByVal dwItem1 As Integer, ByVal dwItem2 As Integer)

        Private Enum Flags
            SHCNE_ASSOCCHANGED = &H8000000
            SHCNF_IDLIST = &H0
        End Enum

        Public Shared Sub RefreshDesktop()
            ' No items are passed, because the association event needs none.
            SHChangeNotify(Flags.SHCNE_ASSOCCHANGED, Flags.SHCNF_IDLIST, 0, 0)
        End Sub
    End Class
End Module
