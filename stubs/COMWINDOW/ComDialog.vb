' Stand-in for the maker's COMWINDOW, which can't be had here: the base window of the dialogs.
Imports System.Windows

''' <summary>
''' ダイアログの基底ウィンドウ
''' </summary>
Public Class ComDialog
    Inherits Window
End Class
