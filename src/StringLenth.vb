''' <summary>
''' Measures the length of a text on paper.
''' </summary>
Module StringLenth

    '============================================================================
    '    機能      : 文字列の長さ
    '
    '    返り値    : Double 文字列の長さ
    '
    '    機能説明  : 全角文字は文字幅、半角文字（英数字と半角カナ）は文字幅の半分とし、
    '                文字と文字の間に文字間隔を加える。空の値は 0 とみなす。
    '
    '============================================================================
    Public Function Moji_Wide(ByVal strString As String, ByVal dblWide As Object, ByVal dblKankaku As Object) As Double
        Dim chrMoji As Char
        Dim dblLenth As Double = 0

        ' Nothing also equals "" in this comparison, so both return 0, which keeps the Len - 1 gap
        ' count below from reaching -1.
        If strString = "" Then
            Return 0
        End If

        For Each chrMoji In strString
            If AscW(chrMoji) < &H80 Or (AscW(chrMoji) >= &HFF61 And AscW(chrMoji) <= &HFF9F) Then
                dblLenth = dblLenth + Val(dblWide) / 2
            Else
                dblLenth = dblLenth + Val(dblWide)
            End If
        Next

        ' Codes below &H80 and half-width katakana count half the width, so "A全" at width 3 and
        ' spacing 0.5 gives 1.5 + 3 + 0.5 × 1 = 5.
        Return dblLenth + Val(dblKankaku) * (Len(strString) - 1)
    End Function
End Module
