''' <summary>
''' Refreshes the Windows desktop by calling the Shell32 function SHChangeNotify through
''' RefreshDesktop, with the two private flag values.
''' </summary>
Module Desktop_aktualisieren
    Public Class WinApi

        <System.Runtime.InteropServices.DllImport("Shell32.dll", EntryPoint:="SHChangeNotify", CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
        Private Shared Sub SHChangeNotify(ByVal wEventID As Integer, ByVal uFlags As Integer,
                                          ByVal dwItem1 As Integer, ByVal dwItem2 As Integer)
        End Sub

        '''<summary>
        ''' Aktualisiert den Desktop
        '''</summary>
        Public Shared Sub RefreshDesktop()
            ' An association-changed event with both item arguments zero makes the shell reload
            ' its icons as a whole, not for one item.
            SHChangeNotify(Flags.SHCNE_ASSOCCHANGED, Flags.SHCNF_IDLIST, 0, 0)
        End Sub

        '''<summary>
        ''' Flags für die SHChangeNotify-API-Funktion
        '''</summary>
        Private Enum Flags As Integer
            SHCNE_ASSOCCHANGED = &H8000000
            SHCNF_IDLIST = &H0
        End Enum

    End Class
End Module
