Public Class SectionTests
    ''' <summary>
    ''' Opens a section from the menu. Each 問題 button must draw its problem and fill what its
    ''' answer reads: answers lists, problem by problem, the monkotas slots and the answer pictures.
    ''' 答え must then draw the answer into PictureBox3, beside its heading, and the print button must show the section's canvas
    ''' on its print sheet beside a drawn answer sheet.
    ''' </summary>
    <Theory>
    <InlineData(1, "Form11", "1-5|kotacan|6-8|9-14|15-18|19-22", "Form12", "Form13")>
    <InlineData(2, "Form21", "1-4|5-8|9-12|13-16|17-21|22-26,kotacan", "Form32", "Form23")>
    <InlineData(3, "Form31", "1-4,kotacan1,g4can1|5-8,kotacan2,g4can2|9-12,kotacan3,g4can3|13-16,kotacan4,g4can4|17-20,kotacan5,g4can5|21-24,kotacan6,g4can6", "Form32", "Form33")>
    <InlineData(4, "Form41", "1,kotacan1|5,kotacan2|9,kotacan3|13,kotacan4|17,kotacan5|21,kotacan6", "Form32", "Form43")>
    <InlineData(5, "Form51", "1-6|7-10|11-14|15-18|19-22|23-24", "Form32", "Form53")>
    <InlineData(6, "Form61", "kotacan1,g4can1|kotacan2,g4can2|kotacan3,g4can3|kotacan4,g4can4|kotacan5,g4can5|kotacan6,g4can6", "Form62", "Form63")>
    <InlineData(7, "Form71", "kotacan1|kotacan2|kotacan3|kotacan4|kotacan5|kotacan6", "Form72", "Form73")>
    <InlineData(8, "Form81", "1-2,kotacan1|3-4,kotacan2|5-6,kotacan3|7-8,kotacan4|9-10,kotacan5|11-12,kotacan6", "Form82", "Form83")>
    <InlineData(9, "Form86", "1-2,kotacan1|3-4,kotacan2|5-6,kotacan3|7-8,kotacan4|9-10,kotacan5|11-12,kotacan6", "Form87", "Form88")>
    <InlineData(10, "Form91", "1|2-5|6,kotacan1", "Form92", "Form93")>
    Sub SectionDrawsProblemsAnswersAndPrintSheet(menuButton As Integer, name As String, answers As String, sheet As String, answerSheet As String)
        Dim f As Object = Open(menuButton, name)
        Dim problems = answers.Split("|"c)
        For n = 1 To problems.Length
            Dim slots = problems(n - 1).Split(","c)
            Array.Clear(f.monkotas, 0, f.monkotas.Length)
            For Each s In slots.Where(Function(t) Not Char.IsDigit(t(0)))
                Graphics.FromImage(CallByName(f, s, CallType.Get)).Clear(Color.Transparent)
            Next
            Click(f, "Button" & n)
            Assert.Equal(n, CInt(f.monnum))
            Assert.False(Blank(Picture(f, "PictureBox1")), name & " 問題" & n)
            For Each s In slots
                If Char.IsDigit(s(0)) Then
                    Dim r = s.Split("-"c)
                    For i = CInt(r(0)) To CInt(r(r.Length - 1))
                        Assert.False(String.IsNullOrEmpty(f.monkotas(i)), name & " 問題" & n & ": monkotas(" & i & ")")
                    Next
                Else
                    Assert.False(Blank(CallByName(f, s, CallType.Get)), name & " 問題" & n & ": " & s)
                End If
            Next
            Assert.True(Blank(Picture(f, "PictureBox3")))
            Click(f, "Button7")
            Assert.False(Blank(Picture(f, "PictureBox3"), New Rectangle(0, 0, 45, 35)), name & " 答え " & n)
        Next
        Click(f, "Button8")
        Assert.Same(f.canvas, Picture(Opened(sheet), "PictureBox1"))
        Assert.False(Blank(Picture(Opened(answerSheet), "PictureBox1")))
        f.Close()
        Assert.Null(Opened(answerSheet))
    End Sub

    <Theory>
    <InlineData(5, "Form51", 2, "Form55", "Form56")>
    <InlineData(2, "Form21", 1, "Form15", "Form34")>
    <InlineData(9, "Form86", 1, "Form54", "Form34")>
    Sub HintOpensTheWindowsOfTheProblem(menuButton As Integer, name As String, problem As Integer, hint1 As String, hint2 As String)
        Dim f = Open(menuButton, name)
        Click(f, "Button" & problem)
        Click(f, "Button9")
        Assert.NotNull(Opened(hint1))
        Assert.NotNull(Opened(hint2))
        f.Close()
        Assert.Null(Opened(hint1))
    End Sub

    ''' <summary>Each answer "A(3,-2)" of section 2's problems 5 and 6 names a point that is drawn.</summary>
    <Fact>
    Sub CoordinateProblemsAnswerThePointsTheyDraw()
        Dim f As Form21 = Open(2, "Form21")
        Click(f, "Button5")
        For i = 0 To 4
            Dim p = Regex.Match(f.monkotas(17 + i), "^" & "ABCDE"(i) & "\((-?\d+),(-?\d+)\)$")
            Assert.True(p.Success, f.monkotas(17 + i))
            ' The grid's origin is at (325, 348) in a 600 px picture drawn at (50, 60) and 0.9 scale.
            Assert.True(Dark(Picture(f, "PictureBox1"), 50 + 0.9 * (327 + 25 * CInt(p.Groups(1).Value)), 60 + 0.9 * (350 - 25 * CInt(p.Groups(2).Value))), f.monkotas(17 + i))
        Next
        Click(f, "Button6")
        For i = 0 To 4
            Dim p = Regex.Match(f.monkotas(22 + i), "^" & "ABCDE"(i) & "\((-?\d+),(-?\d+)\)$")
            Assert.True(p.Success, f.monkotas(22 + i))
            Assert.True(Dark(f.kotacan, 327 + 25 * CInt(p.Groups(1).Value), 350 - 25 * CInt(p.Groups(2).Value)), f.monkotas(22 + i))
        Next
        f.Close()
    End Sub
End Class
