''' <summary>
''' The choices of a selection form: the row buttons, and saving and loading the 30 codes.
''' </summary>
Public Class SelectionTests
    <Fact>
    Public Sub RowButtonCopiesItsHeadBoxIntoItsFiveSlots()
        ui(Sub()
            Dim f = My.Forms.Form15
            f.Show()
            waku(f, 16).Text = "A1"
            waku(f, 33).Text = "A6"
            ' Button4 is expected to copy box 33 into slots 11 to 15 only; slot 16, set
            ' beforehand, shows that the copy stops at its row.
            f.Button4.PerformClick()
            For i = 11 To 15
                Assert.Equal("A6", waku(f, i).Text)
            Next
            Assert.Equal("A1", waku(f, 16).Text)
            f.Close()
           End Sub)
    End Sub

    ''' <summary>
    ''' 保存 writes the 30 codes as one Shift_JIS line into folder under the working folder, and 呼込
    ''' reads them back after they were changed.
    ''' </summary>
    Private Sub hozonYobikomi(ByVal f As Object, ByVal folder As String, ByVal codes As String())
        ' A new random folder under the temp path becomes the working folder, so the saved file
        ' starts absent and is found by its relative path.
        Dim work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(work, folder))
        Dim mae As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(work)
        Try
            f.Show()
            For i = 1 To 30
                ' Codes repeat by i Mod codes.Length: with {A7, A3, A5}, slots 1, 2 and 3 get A3,
                ' A5 and A7.
                waku(f, i).Text = codes(i Mod codes.Length)
            Next
            waku(f, 37).Text = "練習"
            botan(f, 8).PerformClick()
            ' Each code is followed by a comma, the last one too, with no line break.
            Dim line As String = String.Join("", Enumerable.Range(1, 30).Select(Function(i) codes(i Mod codes.Length) & ","))
            Assert.Equal(line, File.ReadAllText(Path.Combine(work, folder, "練習"), Encoding.GetEncoding("shift_jis")))
            For i = 1 To 30
                ' Emptied so that only 呼込 can bring the codes back.
                waku(f, i).Text = ""
            Next
            waku(f, 38).Text = "練習"
            botan(f, 9).PerformClick()
            For i = 1 To 30
                Assert.Equal(codes(i Mod codes.Length), waku(f, i).Text)
            Next
            f.Close()
        Finally
            ' Restored even on failure, since the working folder belongs to the whole test
            ' process.
            Directory.SetCurrentDirectory(mae)
        End Try
    End Sub

    <Fact>
    Public Sub Form15SavesAndLoadsInDataIN11()
        ui(Sub()
            hozonYobikomi(My.Forms.Form15, "dataIN11", {"A7", "A3", "A5"})
           End Sub)
    End Sub

    <Fact>
    Public Sub Form25SavesAndLoadsInDataIN22()
        ui(Sub()
            hozonYobikomi(My.Forms.Form25, "dataIN22", {"B7", "A2", "B4", "A6"})
           End Sub)
    End Sub
End Class
