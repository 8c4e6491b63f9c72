''' <summary>
''' What the four sheet windows share: a page of 30 numbered items, drawn by the selection form's
''' own renderer, shown in a scrollable box and printed by 印刷 through PrintDocument1. Form16 and
''' Form17 (Form15's problem and answer sheets) and Form26 and Form27 (Form25's) only say which page,
''' list and renderer they use.
''' </summary>
Public Class InsatsuForm

    ''' <summary>
    ''' Draws items 1 to 30 of list on page, numbered (1) to (30), in two columns of 15 rows, the
    ''' left column first, below the title when there is one. Each item is drawn by renderer (gyou2
    ''' or gyou23) on its own target bitmap mato, cleared to transparent first, and that cell is then
    ''' copied onto the page; a bold (太字) sheet copies it twice, one pixel apart. The window is named
    ''' after the sheet.
    ''' </summary>
    Protected Sub kaku(ByVal page As Bitmap, ByVal list() As String, ByVal renderer As Action(Of Integer, Integer, String, Integer),
                       ByVal mato As Bitmap, ByVal futoji As Boolean, ByVal title As String)
        ' Only the problem sheet has a title.
        Text = If(title = "", "解答用紙", "問題用紙")
        Dim ue As Integer = If(title = "", 0, 80)
        Dim haba As Integer = page.Width \ 2
        Dim takasa As Integer = (page.Height - ue) \ 15
        Using pg As Graphics = Graphics.FromImage(page), mg As Graphics = Graphics.FromImage(mato)
            pg.Clear(Color.White)
            For k = If(title = "", 1, 0) To 30
                mg.Clear(Color.Transparent)
                Dim waku As Rectangle
                If k = 0 Then
                    ' The title is centred at the top, 28 px for each full-width character.
                    renderer((page.Width - title.Length * 28) \ 2, 20, title, 40)
                    waku = New Rectangle(0, 0, page.Width, ue)
                Else
                    renderer(0, 0, "(" & k & ")" & list(k), haba \ 27)
                    waku = New Rectangle(((k - 1) \ 15) * haba, ue + ((k - 1) Mod 15) * takasa, haba, takasa)
                End If
                pg.DrawImage(mato, waku, New Rectangle(0, 0, waku.Width, waku.Height), GraphicsUnit.Pixel)
                If futoji Then
                    waku.Offset(1, 0)
                    pg.DrawImage(mato, waku, New Rectangle(0, 0, waku.Width, waku.Height), GraphicsUnit.Pixel)
                End If
            Next
        End Using
        PictureBox1.Image = page
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' The page is scaled to fit inside the margins, keeping its proportions. It is printed from a
    ''' copy that is disposed at once: under Mono the printer keeps a link to the image it drew, and
    ''' the page itself, left to the finalizer, crashes the program at its end.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Using page As New Bitmap(PictureBox1.Image)
            Dim m As Rectangle = e.MarginBounds
            Dim bai As Double = Math.Min(m.Width / page.Width, m.Height / page.Height)
            e.Graphics.DrawImage(page, m.Left, m.Top, CInt(page.Width * bai), CInt(page.Height * bai))
        End Using
    End Sub
End Class
