''' <summary>
''' Turns a point about a base point.
''' </summary>
Module Rotation

    '============================================================================
    '    機能      : 座標回転
    '
    '    機能説明  : 点(dblX, dblY)を基点(dblKitenX, dblKitenY)を中心に
    '                dblKakudo 度、反時計回りに回転する。
    '
    '============================================================================
    Public Sub MojiRotation(ByVal dblKitenX As Double, ByVal dblKitenY As Double, ByRef dblX As Double, ByRef dblY As Double, ByVal dblKakudo As Double)
        Dim dblRad As Double = dblKakudo * Math.PI / 180
        Dim dblDx As Double = dblX - dblKitenX
        Dim dblDy As Double = dblY - dblKitenY

        dblX = dblKitenX + dblDx * Math.Cos(dblRad) - dblDy * Math.Sin(dblRad)
        dblY = dblKitenY + dblDx * Math.Sin(dblRad) + dblDy * Math.Cos(dblRad)
    End Sub
End Module
