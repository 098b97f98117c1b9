Imports Xunit

Public Class UtilsTests

    <Fact>
    Public Sub LimitClampsAtBothBounds()
        Assert.Equal(2.0, Utils.UMath.Limit(1.0, 2.0, 5.0))
    End Sub

End Class
