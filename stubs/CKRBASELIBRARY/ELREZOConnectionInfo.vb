' Stand-in for the maker's CKRBASELIBRARY, which can't be had here: the connection settings
' that the host program sets at its start.

''' <summary>
''' 接続情報
''' </summary>
Public Class ELREZOConnectionInfo

    ''' <summary>
    ''' CF000のデータベース
    ''' </summary>
    Public Shared Property ConnectionStringCom As String

    ''' <summary>
    ''' KF02、KF03のデータベース
    ''' </summary>
    Public Shared Property ConnectionStringKei As String

    ''' <summary>
    ''' JF000のデータベース
    ''' </summary>
    Public Shared Property ConnectionStringJuk As String

End Class
