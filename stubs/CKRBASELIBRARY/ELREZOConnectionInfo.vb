' Stand-in for the maker's CKRBASELIBRARY, which can't be had here: the connection settings
' that the host program sets at its start.

''' <summary>
''' 接続情報
''' </summary>
Public Class ELREZOConnectionInfo

    ''' <summary>
    ''' 共通データベース(CF000)
    ''' </summary>
    Public Shared Property ConnectionStringCom As String

    ''' <summary>
    ''' 経理データベース(KF02、KF03)
    ''' </summary>
    Public Shared Property ConnectionStringKei As String

    ''' <summary>
    ''' 受給データベース(JF000)
    ''' </summary>
    Public Shared Property ConnectionStringJuk As String

End Class
