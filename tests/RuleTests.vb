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

    ''' <summary>
    ''' Section 2, problems 3 and 4: time over a fixed speed is proportional and carries ○, and a
    ''' drop of 0.6 ℃ per 100 m is 0.006 per metre of x.
    ''' </summary>
    <Fact>
    Sub AppliedProblemsMarkProportionAndUseTheRateOfTheirText()
        Dim f As New Form21()
        For k = 1 To 60
            f.mon3()
            If f.monkotas(11).StartsWith("y=#x/") Then Assert.EndsWith("○", f.monkotas(11))
            f.mon4()
            If f.monkotas(13).StartsWith("y=-0.") Then Assert.StartsWith("y=-0.006x+", f.monkotas(13))
        Next
    End Sub

    ''' <summary>
    ''' Sections 6 and 7, problem 1: the key that the later problems compare with, to draw again on a
    ''' repeat, is the signed and reduced constant of problem 1's equation.
    ''' </summary>
    <Theory>
    <InlineData(GetType(Form61), 4)>
    <InlineData(GetType(Form71), 1)>
    Sub RepeatKeyIsTheEquationOfProblem1(section As Type, slot As Integer)
        Dim f As Object = Activator.CreateInstance(section)
        For k = 1 To 20
            f.mon1()
            Dim m = Regex.Match(f.monkotas(slot), "^y=(-?)#(\d+)/(?:(\d+)x|x)#$")
            Assert.True(m.Success, f.monkotas(slot))
            Assert.Equal(m.Groups(1).Value & m.Groups(2).Value & "," & If(m.Groups(3).Success, m.Groups(3).Value, "1"), f.monkotas(25))
        Next
    End Sub

    ''' <summary>
    ''' Section 8: the six problems of a sheet are six different functions, although each earlier
    ''' problem already carries its domain after its equation.
    ''' </summary>
    <Fact>
    Sub SheetProblemsAreDifferentFunctions()
        Dim f As New Form81()
        For k = 1 To 15
            f.mon1() : f.mon2() : f.mon3() : f.mon4() : f.mon5() : f.mon6()
            Dim equations = {1, 3, 5, 7, 9, 11}.Select(Function(i) f.monkotas(i).Split("("c)(0))
            Assert.Equal(6, equations.Distinct().Count())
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

    ''' <summary>
    ''' Section 3's text routines draw a fraction's numerator once: an x over a longer denominator
    ''' takes as many rows above the bar as one x.
    ''' </summary>
    <Theory>
    <InlineData("gyou4", "img4")>
    <InlineData("gyou2", "img")>
    Sub FractionNumeratorIsDrawnOnce(routine As String, image As String)
        Dim f As New Form31()
        CallByName(f, routine, CallType.Method, 0, 40, "#x/12#", 5)
        Dim field = Function(n As String) GetType(Form31).GetField(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
        Dim one As New Bitmap(60, 60)
        Graphics.FromImage(one).DrawString("x", field("fnt"), Brushes.Black, 0, 0)
        Dim ink = Function(b As Bitmap) Enumerable.Range(0, b.Height).Select(Function(y) Enumerable.Range(0, 60).Count(Function(x) Dark(b, x, y))).ToList()
        Dim rows = ink(field(image))
        Dim bar = rows.FindIndex(Function(n) n >= 20)
        Assert.Equal(ink(one).Where(Function(n) n > 0).Count(), rows.Take(bar).Count(Function(n) n > 0))
    End Sub
End Class
