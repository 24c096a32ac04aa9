' Stand-in for the maker's CKRBASELIBRARY, which can't be had here: the value conversions that
' DORVAVEX calls.

''' <summary>
''' 値変換関数
''' </summary>
Public Module ElrezoFunc

    ''' <summary>
    ''' 文字列に変換する(Nothing、DBNull、変換できない値はp_strDefault)
    ''' </summary>
    Public Function CnvCStr(ByVal p_objValue As Object, ByVal p_strDefault As String) As String
        If p_objValue Is Nothing OrElse IsDBNull(p_objValue) Then Return p_strDefault
        Try
            Return CStr(p_objValue)
        Catch ex As Exception
            Return p_strDefault
        End Try
    End Function

    ''' <summary>
    ''' 整数に変換する(Nothing、DBNull、変換できない値はp_intDefault)
    ''' </summary>
    Public Function CnvCInt(ByVal p_objValue As Object, ByVal p_intDefault As Integer) As Integer
        If p_objValue Is Nothing OrElse IsDBNull(p_objValue) Then Return p_intDefault
        Try
            Return CInt(p_objValue)
        Catch ex As Exception
            Return p_intDefault
        End Try
    End Function

End Module
