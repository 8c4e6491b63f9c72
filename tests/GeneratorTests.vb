''' <summary>
''' The generators of Form11 and Form21, through kensaku as mon1 calls it.
''' </summary>
Public Class GeneratorTests
    Shared ReadOnly Codes As String() = {"A1", "A2", "A3", "A4", "A5", "A6", "A7", "B1", "B2", "B3", "B4", "B5", "B6", "B7"}
    ' x, y, a, b
    Shared ReadOnly Atai As Long()() = {New Long() {2, 3, 5, 7}, New Long() {-3, 5, 2, -4}, New Long() {7, -2, -3, 11}}

    <Fact>
    Public Sub EachKindFactorsItsProblemAsAPersonWritesIt()
        ui(Sub()
            Dim f = My.Forms.Form25
            For Each code In Codes
                For n = 1 To 300
                    Dim r = f.kensaku(code)
                    Assert.NotEqual(r(0), r(1))
                    Assert.Contains("(", r(1))
                    For Each v In Atai
                        Assert.True(Tasuke.atai(r(0), v) = Tasuke.atai(r(1), v), code & ": " & r(0) & " ≠ " & r(1))
                    Next
                    ' No "+-", no 1 in front of a letter or bracket, no term with 0.
                    Assert.DoesNotMatch("[+-][+-]|(^|[^0-9])[01][a-z(]|(^|[+(-])0", r(0) & " " & r(1))
                Next
            Next
           End Sub)
    End Sub

    <Fact>
    Public Sub ThirtySlotsOfOneKindComeOutDistinct()
        ui(Sub()
            Dim f = My.Forms.Form25
            For Each code In Codes
                ' At least 50 problems a kind: with fewer than 30, mon1 below would never end.
                Dim seen As New HashSet(Of String)
                For n = 1 To 3000
                    seen.Add(f.kensaku(code)(0))
                Next
                Assert.True(seen.Count >= 50, code & ": " & seen.Count)
                For i = 1 To 30
                    waku(f, i).Text = code
                Next
                f.mon1()
                Assert.Equal(30, f.mondai.Skip(1).Take(30).Where(Function(m) m <> "").Distinct().Count())
            Next
           End Sub)
    End Sub

    <Fact>
    Public Sub UnknownCodeGivesTwoEmptyStringsAndAnEmptySlot()
        ui(Sub()
            For Each r In {My.Forms.Form15.kensaku("B1"), My.Forms.Form25.kensaku("C1"), My.Forms.Form25.kensaku("")}
                Assert.Equal("", r(0))
                Assert.Equal("", r(1))
            Next
            ' mon1 leaves such slots empty and fills the others.
            For Each f In {My.Forms.Form15, My.Forms.Form25}
                For i = 1 To 30
                    waku(f, i).Text = If(i Mod 10 = 0, "C1", "A2")
                Next
                f.mon1()
                For i = 1 To 30
                    Assert.Equal(i Mod 10 = 0, f.mondai(i) = "")
                Next
            Next
           End Sub)
    End Sub
End Class
