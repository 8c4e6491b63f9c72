''' <summary>
''' 印刷実行 opens the problem and the answer sheet, which show the 30 items and print one page.
''' </summary>
Public Class SheetTests
    ''' <summary>
    ''' Presses 印刷実行 on the selection form f with the given codes in its slots, then checks the
    ''' two sheets it opened: each shows its page with ink in every item's cell, and 印刷 prints
    ''' one page. Returns the ink of the problem page.
    ''' </summary>
    Private Function insatsu(ByVal f As Object, ByVal codes() As String, ByVal youshi As Func(Of InsatsuForm())) As Integer
        f.Show()
        For i = 1 To 30
            waku(f, i).Text = codes(i Mod codes.Length)
        Next
        botan(f, 1).PerformClick()
        Application.DoEvents()
        ' The sheets that 印刷実行 opened anew.
        Dim sheets As InsatsuForm() = youshi()
        Dim mondaiyoushi As InsatsuForm = sheets(0), kaitouyoushi As InsatsuForm = sheets(1)
        Assert.Same(f.canvas, mondaiyoushi.PictureBox1.Image)
        Assert.Same(f.kotacan1, kaitouyoushi.PictureBox1.Image)
        For k = 1 To 30
            Assert.NotEqual(f.mondai(k), f.monkotas(k))
            ' Problems: 650 x 123 cells below an 80 px title; answers: 300 x 40 cells. The item's
            ' ink is looked for right of its number (k), which takes up to 56 px.
            Assert.True(sumi(f.canvas, New Rectangle(((k - 1) \ 15) * 650 + 60, 80 + ((k - 1) Mod 15) * 123, 590, 123)) > 50, "problem " & k)
            Assert.True(sumi(f.kotacan1, New Rectangle(((k - 1) \ 15) * 300 + 60, ((k - 1) Mod 15) * 40, 240, 40)) > 50, "answer " & k)
        Next
        For Each sheet In {mondaiyoushi, kaitouyoushi}
            Dim pages As Integer = 0
            AddHandler sheet.PrintDocument1.PrintPage, Sub() pages += 1
            sheet.Button1.PerformClick()
            Assert.Equal(1, pages)
        Next
        Return sumi(f.canvas, New Rectangle(0, 0, 1300, 1935))
    End Function

    <Fact>
    Public Sub Form15ShowsAndPrintsBothSheetsBoldOrPlain()
        ui(Sub()
            Dim f = My.Forms.Form15
            f.RadioButton1.Checked = True
            Dim futoji As Integer = insatsu(f, {"A1", "A2", "A3", "A4", "A5", "A6", "A7"}, Function() {My.Forms.Form16, My.Forms.Form17})
            ' The same problems again in 細字 take less ink.
            f.RadioButton2.Checked = True
            My.Forms.Form16.Close()
            My.Forms.Form16.Show()
            Assert.True(sumi(f.canvas, New Rectangle(0, 0, 1300, 1935)) < futoji)
            f.Close()
           End Sub)
    End Sub

    <Fact>
    Public Sub Form25ShowsAndPrintsBothSheetsOf30DistinctProblems()
        ui(Sub()
            Dim f = My.Forms.Form25
            insatsu(f, {"A1", "B1", "A2", "B2", "A3", "B3", "A4", "B4", "A5", "B5", "A6", "B6", "A7", "B7"}, Function() {My.Forms.Form26, My.Forms.Form27})
            Assert.Equal(30, f.mondai.Skip(1).Take(30).Distinct().Count())
            f.Close()
           End Sub)
    End Sub

    ''' <summary>
    ''' The arc that ¢…¢ puts over its text stays over the text when the item starts right of the
    ''' target's edge.
    ''' </summary>
    <Fact>
    Public Sub ArcMarkStandsOverItsText()
        ui(Sub()
            For Each f As Object In {My.Forms.Form15, My.Forms.Form25}
                For Each mato As Bitmap In {f.img, f.img3}
                    ' Ink right of the start, for the text alone and then for the text with its arc.
                    Dim ink As New List(Of Integer)
                    For Each s In {"@AB@", "¢AB¢"}
                        Using g As Graphics = Graphics.FromImage(mato)
                            g.Clear(Color.White)
                        End Using
                        If mato Is f.img Then f.gyou2(100, 0, s, 20) Else f.gyou23(100, 0, s, 20)
                        Assert.Equal(0, sumi(mato, New Rectangle(0, 0, 100, 40)))
                        ink.Add(sumi(mato, New Rectangle(100, 0, 60, 40)))
                    Next
                    Assert.True(ink(1) > ink(0))
                Next
            Next
           End Sub)
    End Sub
End Class
