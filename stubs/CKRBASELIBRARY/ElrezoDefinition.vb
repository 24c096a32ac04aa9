' Stand-in for the maker's CKRBASELIBRARY, which can't be had here: the definitions that
' DORVAVEX reads, and ElrezoInit, which DORVAVEX only creates.

''' <summary>
''' 定義
''' </summary>
Public Class ElrezoDefinition

    ''' <summary>
    ''' 印刷モード
    ''' </summary>
    Public Enum ENM_PRINT_MODE
        ePrint
        ePreview
        eConfim
        ePreviewEx
        eFile
    End Enum

End Class

''' <summary>
''' 初期化クラス(DORVAVEXは作成するのみ)
''' </summary>
Public Class ElrezoInit
End Class
