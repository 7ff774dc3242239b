''' <summary>
''' The rules the problems rest on: the byte widths that lay out the drawing markup, the ranges and
''' the reduced fractions that the answers hold, and the geometry helpers of section 5.
''' </summary>
Public Class RuleTests
    <Fact>
    Sub WidthsCountFullWidthTwiceAndCutsStopAtTheEnd()
        Assert.Equal(5, Form11.LenB("問題1"))
        Assert.Equal("abc", Form11.sLeft("abc", 5))
        Assert.Equal("ab", Form11.sLeft("abc", 2))
        Assert.Equal("bc", Form11.sRight("abc", 2))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() Form11.sRight("abc", -1))
    End Sub

    ''' <summary>
    ''' Section 2 problem 1: the range of y keeps the order of the range of x, so a negative
    ''' constant turns ≦ into ≧; x found from y is a fraction in lowest terms.
    ''' </summary>
    <Fact>
    Sub RangesFollowTheSignAndFractionsAreReduced()
        Dim f As New Form21()
        For k = 1 To 40
            f.mon1()
            Dim a = CInt(Regex.Replace(f.monkotas(1), "^y=(-?)(\d*)x$", Function(m) m.Groups(1).Value & If(m.Groups(2).Value = "", "1", m.Groups(2).Value)))
            Dim r = Regex.Match(f.monkotas(4), "^(-?\d+)(≦|≧)y(≦|≧)(-?\d+)$")
            Assert.True(r.Success, f.monkotas(4))
            Dim low = CInt(r.Groups(1).Value), high = CInt(r.Groups(4).Value)
            Assert.Equal(If(a > 0, "≦", "≧"), r.Groups(2).Value)
            Assert.Equal(a > 0, low < high)
            Assert.Equal(0, low Mod a)
            Dim q = Regex.Match(f.monkotas(3), "^x=(-?)#(\d+)/(\d+)#$")
            If q.Success Then
                Dim n = CInt(q.Groups(2).Value), d = CInt(q.Groups(3).Value)
                Assert.True(d > 1)
                Assert.Equal(1, CInt(Numerics.BigInteger.GreatestCommonDivisor(n, d)))
            Else
                Assert.Matches("^x=-?\d+$", f.monkotas(3))
            End If
        Next
    End Sub

    <Fact>
    Sub CrossingAndTurningReturnTheirPoint()
        Dim f As New Form51()
        Dim p = f.Kouten(0, 0, 10, 10, 0, 10, 10, 0)
        Assert.Equal({5, 5}, {p(1), p(2)})
        p = f.Tenkaiten(0, 0, 10, 0, 90)
        Assert.Equal({0, 10}, {p(1), p(2)})
        p = f.Senhyouji(0, 0, 100, 0, 1)
        Assert.True(p(2) > 0)
        Assert.True(f.Senhyouji(0, 0, 100, 0, 2)(2) < 0)
    End Sub
End Class
