''' <summary>
''' Mirrors a point about a base point.
''' </summary>
Module Hanten

    '============================================================================
    '    機能      : 座標反転
    '
    '    機能説明  : 点(dblX, dblY)を基点で反転する。
    '                "X" は左右反転、"Y" は上下反転。
    '
    '============================================================================
    Public Sub HantenModel(ByVal dblKitenX As Double, ByVal dblKitenY As Double, ByRef dblX As Double, ByRef dblY As Double, ByVal strJiku As String)
        Select Case strJiku
            Case "X"
                dblX = 2 * dblKitenX - dblX
            Case "Y"
                dblY = 2 * dblKitenY - dblY
        End Select
    End Sub
End Module
