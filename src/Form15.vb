' Lets the user pick a problem type (A1 to A7) for each of 30 numbered slots, then builds a
' problem set by asking Form11 to generate one problem per slot, stores the results in the public
' arrays mondai and monkotas, and reopens Form16 and Form17. A slot whose main text repeats an
' earlier slot is generated again. Six extra combo boxes each copy one choice into a block of five
' slots, and the 30 choices can be saved to, and loaded from, a comma-separated file in the
' dataIN11 folder. The class also holds bitmaps, fonts and pens, plus two layout routines, gyou2
' and gyou23. They render a string with inline markup for roots, fractions, tall brackets, signs
' and powers onto img and img3, wrapping lines by a width count.
Imports System.IO
Imports System.Text
Public Class Form15
    ''' <summary>
    ''' Each bitmap here is paired with a Graphics created from it when the form is built, and
    ''' drawing through that Graphics writes into that bitmap, so the pair has to be replaced
    ''' together if either one is.
    ''' </summary>
    Public canvas As Bitmap = New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public kotacan1 As Bitmap = New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Public g4can1 As Bitmap = New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)

    ''' <summary>
    ''' img is 1300×600 and receives every drawing call in gyou2 through g; each wrapped line moves
    ''' 40 pixels lower, and anything drawn below 600 pixels falls outside the bitmap and is clipped
    ''' away.
    ''' </summary>
    Public img As New Bitmap(1300, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is only 300 pixels wide and receives all output of gyou23 through g3, so the su passed
    ''' to gyou23, together with the start xx, has to keep lines inside that width.
    ''' </summary>
    Public img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = Graphics.FromImage(img4)

    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' In the layout routines fnt draws ordinary and full-width characters and the √ glyph, fntcc
    ''' (italic Times New Roman) draws lowercase letters, and fntt (size 12) draws the small raised
    ''' digits.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23) 'cm
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16) 'cm小
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every overline, fraction bar and arc in the layout routines.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random

    '変数はpublicで定義(それ以外はerror)

    Public monkota(100) As String '解答と種目番号の読込
    Public monkotas(100) As String '種目の要素を読込り次の解答を入った
    Public mondai(120) As String '問題番号

    Public monnum As Integer 'text()への代入と種目上の変数番号
    Public dai As String '大問
    Public kota As String '小問
    Public dai1 As String
    Public dai2 As String
    Public zan1 As String
    Public zan2 As String
    Public za(100) As String
    Public kota1 As String
    Public kota2 As String '図で使用した小問
    Public kota11 As String
    Public kota22 As String '図で使用した小問

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS. The layout routines compare this with the
    ''' character count to tell a half-width character (1 byte, e.g. "A") from a full-width one (2
    ''' bytes, e.g. "あ"), which sets both the character's advance and its width count.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives the whole "ab"; a negative iLength
    ''' makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        'ver 0.12 の関数は半角・全角とも1文字として数える
        If Not iLength > stTarget.Length Then
            Return (stTarget.Substring(stTarget.Length - iLength))
        Else
            Return (stTarget)
        End If
    End Function

    ''' <summary>
    ''' Same bounds rule as sRight, taken from the left end: sLeft("abcde", 2) gives "ab",
    ''' sLeft("ab", 5) gives "ab", and an iLength of 0 gives an empty string.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        'ver 0.12 の関数は半角・全角とも1文字として数える
        If Not iLength > stTarget.Length Then
            Return (stTarget.Substring(0, iLength))
        Else
            Return (stTarget)
        End If

    End Function
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' Bracket glyphs go to the scratch bitmap imgk, as in gyou23, and all output goes to g.
        Dim imgk As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(imgk)
        Dim x2, ser, gyoukan, i, j, k, c, wd, x1, xpos, xfugou, xk, sp3, xe As Integer
        Dim sti, sp1, sp2 As String
        '1行列用sub
        gyoukan = 40
        ' yy is moved down 12 so that raised numerators and powers, drawn at yy - 12, still start
        ' at or below the caller's yy.
        yy = 12 + yy
        x2 = 0
        c = 0
        ' The upper bound is read once when the loop starts, so the loop runs for the original
        ' length even though st is trimmed and padded inside. Every pass must leave at least one
        ' character for the Remove at the bottom, which is why span tokens append spaces.
        For ser = 1 To st.Length
            ' Lowercase ASCII letters are drawn in italic Times New Roman, 4 pixels higher than
            ' other text; m and w advance 22 pixels and other letters 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x2 = x2 + 22
                Else
                    x2 = x2 + 15
                End If
                c = c + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' A tilde becomes a small "3" drawn on the text line, advancing 12 pixels and 1
                ' unit.
                g.DrawString("3", fntt, Brushes.Black, xx + x2 + 3, yy)
                x2 = x2 + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("(", fnt, Brushes.Black, -7, 0)
                ' The bracket glyph is drawn into the white 50×100 scratch image and then
                ' stretched to 50×200 on g, so it comes out twice as tall and can span a raised
                ' numerator and its denominator. The white background is copied too, so it blanks
                ' whatever was already drawn in that 50×200 block of g.
                g.DrawImage(imgk, xx + x2 + 5, yy - 12, 50, 200)
                x2 = x2 + 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(imgk, xx + x2 + 3, yy - 12, 50, 200)
                ' A closing bracket advances 12 pixels, against 11 for an opening one.
                x2 = x2 + 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(imgk, xx + x2 + 5, yy - 12, 50, 200)
                x2 = x2 + 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(imgk, xx + x2 + 3, yy - 12, 50, 200)
                x2 = x2 + 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "&" Then ' ルートの data例:&√8&
                st = st.Remove(0, 1) + "   "
                ' If no closing & follows, IndexOf returns -1 and Strings.Left throws an
                ' ArgumentException, so every opening marker needs its partner.
                i = st.IndexOf("&")
                sti = Strings.Left(st, i)
                sp1 = ""
                For k = 1 To sti.Length + 2
                    sp1 = sp1 + Chr(32)
                Next
                ' After the body is cut out, st starts with the closing &, which the Remove at the
                ' bottom of the loop consumes. For "&8&xy" st becomes "&xy" plus six spaces and
                ' then "xy" plus six spaces. The spare spaces keep st long enough for the
                ' remaining passes and are drawn as blank advances after the real text.
                st = st.Remove(0, i) + sp1
                g.DrawString("√", fnt, Brushes.Black, xx + x2 + 3, yy)
                g.DrawString(sti, fnt, Brushes.Black, xx + x2 + 3 + 19, yy)
                x2 = x2 + sti.Length * 16 + 24
                c = c + sti.Length + 1
                g.DrawLine(pen1b, xx + x2 - sti.Length * 16, yy + 1, xx + x2, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then ' 大かっこ/√   ○○(√@8$1$) 文字を"$"で挟む"√"の印は"@"
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("@")
                sti = Strings.Left(st, i)
                sp1 = ""
                For k = 1 To sti.Length + 2
                    sp1 = sp1 + Chr(32)
                Next
                st = st.Remove(0, i) + sp1
                g.DrawString(sti, fnt, Brushes.Black, xx + x2 + 3, yy)
                x2 = x2 + sti.Length * 16
                c = c + sti.Length
            ElseIf Strings.Left(st, 1) = "¢" Then 'data例:¢AB¢
                '( )を含めた□全体と文字を"¢""¢"で挟む
                st = st.Remove(0, 1) + "   "
                ' A span between ¢ marks is drawn as text under a shallow arc opening downward, 24
                ' pixels wide, over its last 24 pixels. For "¢AB¢", x2 grows by 32 and the arc
                ' runs from 24 pixels before the new x2 up to it.
                i = st.IndexOf("¢")
                sti = Strings.Left(st, i)
                sp1 = ""
                For k = 1 To sti.Length + 2
                    sp1 = sp1 + Chr(32)
                Next
                st = st.Remove(0, i) + sp1
                g.DrawString(sti, fnt, Brushes.Black, xx + x2 + 3, yy)
                x2 = x2 + sti.Length * 16
                c = c + sti.Length
                g.DrawArc(pen1b, xx + x2 - sti.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + x2 + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + x2 + 3, yy + 8)
                x2 = x2 + 17
                c = c + 1
            ElseIf Strings.Left(st, 1) = "^" Then ' 上つき小文字
                g.DrawString("2", fntt, Brushes.Black, xx + x2 + 3, yy)
                x2 = x2 + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then ' ^2
                g.DrawString("2", fntt, Brushes.Black, xx + x2 + 3, yy - 12)
                x2 = x2 + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then ' ^3
                g.DrawString("3", fntt, Brushes.Black, xx + x2 + 3, yy - 12)
                x2 = x2 + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "#" Then ' params分数 '2014/04/02  #2/AB/#
                st = st.Remove(0, 1) + "  "
                i = st.IndexOf("/")
                sp1 = Strings.Left(st, i)
                st = st.Remove(0, i + 1) + "                   　  "
                i = st.IndexOf("#")
                sp2 = Strings.Left(st, i)
                st = st.Remove(0, i) + "                    　 "
                ' Every fraction form starts 2 pixels to the right of the current pen position.
                x2 = x2 + 2
                ' A numerator of exactly "0" is drawn as a lone 0 whatever the denominator, and a
                ' denominator of exactly "1" drops the fraction and prints the numerator inline at
                ' 15 pixels per character.
                If sp1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + x2, yy)
                    x2 = x2 + 15
                    c = c + 1
                ElseIf sp2 = "1" Then
                    g.DrawString(sp1, fnt, Brushes.Black, xx + x2, yy)
                    x2 = x2 + sp1.Length * 15
                    c = c + sp1.Length
                Else
                    ' Stacked form with the shorter numerator: its characters are shifted right by
                    ' sp3, 7 pixels per character of length difference, half their 14-pixel
                    ' advance, to sit centred over the denominator. For "#1/12#" the 1 lands at x2
                    ' + 12, the denominator digits at x2 + 5 and x2 + 20, and the bar runs from x2
                    ' + 5 to x2 + 44.
                    If sp1.Length < sp2.Length Then
                        sp3 = (sp2.Length - sp1.Length) * 7
                        xpos = xx + x2 + 5
                        wd = 0
                        x1 = 0
                        xe = 0
                        xk = 0
                        xfugou = 0
                        For k = 0 To sp1.Length - 1
                            ' A √ here is drawn without the centring shift and takes 17 pixels; x1
                            ' keeps the point 20 pixels past its left edge, and wd and xk are set
                            ' as in the branch below.
                            If sp1.Substring(k, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, xpos, yy - 12)
                                x1 = xpos + 15 + 5          ' / の前　平方根の線の開始位置
                                xpos = xpos + 15 + 2        ' 　　　　 ルート位置
                                wd = 6                      ' √がある場合
                                xk = 2
                            ElseIf sp1.Substring(k, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, xpos + sp3, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, xpos + sp3, yy - 4)
                                xpos = xpos + 14
                            ElseIf sp1.Substring(k, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xpos + sp3 + 4, yy - 12)
                                xpos = xpos + 10
                            Else
                                If sp1.Substring(k, 1) >= "a" And sp1.Substring(k, 1) <= "z" Then
                                    g.DrawString(sp1.Substring(k, 1), fntcc, Brushes.Black, xpos + sp3, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(sp1.Substring(k, 1), fnt, Brushes.Black, xpos + sp3, yy - 12)
                                End If
                                xpos = xpos + 14
                            End If
                            If wd = 6 Then
                                If sp1.Substring(k, 1) = "+" Or sp1.Substring(k, 1) = "-" Then
                                    xfugou = xpos + 5 - 14 ' ±の位置に戻す
                                End If
                            End If
                        Next
                        ' Denominator characters sit 23 pixels below the numerator line, 15 pixels
                        ' apart from x2 + 5, with lowercase letters in italic as elsewhere.
                        For j = 0 To sp2.Length - 1 ' 分母のpoint
                            If sp2.Substring(j, 1) >= "a" And sp2.Substring(j, 1) <= "z" Then
                                g.DrawString(sp2.Substring(j, 1), fntcc, Brushes.Black, xx + x2 + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g.DrawString(sp2.Substring(j, 1), fnt, Brushes.Black, xx + x2 + 5 + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        ' Here the bar length comes from the denominator: 13 pixels per character
                        ' plus 5, drawn 8 pixels longer still. x2 then moves 12 pixels past that
                        ' width, and c grows by the denominator length plus one.
                        sp3 = (sp2.Length * 13) + 5
                        g.DrawLine(pen1b, xx + x2 + 5, 25 + yy - 12, xx + x2 + sp3 + 13, 25 + yy - 12)
                        x2 = x2 + sp3 + 7 + 5
                        c = c + sp2.Length + 1
                    Else
                        ' Stacked form with a numerator at least as long as the denominator: now
                        ' the denominator is the part shifted right by sp3, 7 pixels per character
                        ' of difference, and the numerator is drawn from x2 + 5 with no shift.
                        sp3 = (sp1.Length - sp2.Length) * 7
                        xpos = xx + x2 + 5
                        wd = 0
                        x1 = 0
                        xe = 0
                        xk = 0
                        xfugou = 0
                        For k = 0 To sp1.Length - 1
                            If sp1.Substring(k, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, xpos, yy - 12)
                                x1 = xpos + 15 + 5          ' / の前　平方根の線の開始位置
                                xpos = xpos + 15 + 2        ' 　　　　 ルート位置
                                wd = 6                     ' √がある場合
                                xk = 2                     ' 符号
                            ElseIf sp1.Substring(k, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, xpos, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, xpos, yy - 4)
                                xpos = xpos + 14
                            ElseIf sp1.Substring(k, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, xpos + 4, yy - 12)
                                xpos = xpos + 10
                            Else
                                If sp1.Substring(k, 1) >= "a" And sp1.Substring(k, 1) <= "z" Then
                                    g.DrawString(sp1.Substring(k, 1), fntcc, Brushes.Black, xpos, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(sp1.Substring(k, 1), fnt, Brushes.Black, xpos, yy - 12)
                                End If
                                xpos = xpos + 14
                            End If
                            ' After a √ has been seen, a following + or - records in xfugou where
                            ' the overline must stop, so the line covers the radicand and not the
                            ' term after the sign.
                            If wd = 6 Then
                                If sp1.Substring(k, 1) = "+" Or sp1.Substring(k, 1) = "-" Then
                                    xfugou = xpos + 5 - 14 ' ±の位置に戻す
                                End If
                            End If
                        Next
                        ' With a √ in the numerator, an overline is drawn 1 pixel above the
                        ' numerator line. It runs from x1 to xfugou when a sign was seen, else to
                        ' xe, 5 pixels past the last numerator character. For "#√3/2#" the √ sits
                        ' at x2 + 5, x1 is x2 + 25, the 3 is at x2 + 22, and the line ends at x2 +
                        ' 41.
                        If wd = 6 Then
                            xe = xpos + 5
                            If xe > xfugou And xfugou > 0 Then
                                g.DrawLine(pen1b, x1, yy - 11, xfugou, yy - 11) ' 分子の上線の表示
                            Else
                                g.DrawLine(pen1b, x1, yy - 11, xe, yy - 11)
                            End If
                        End If
                        ' The denominator is shifted by sp3 for centring and by xk, 2 more pixels
                        ' when a √ is present; in "#√3/2#" the 2 lands at x2 + 5 + 7 + 2 = x2 +
                        ' 14.
                        For j = 0 To sp2.Length - 1
                            If sp2.Substring(j, 1) >= "a" And sp2.Substring(j, 1) <= "z" Then
                                g.DrawString(sp2.Substring(j, 1), fntcc, Brushes.Black, xx + x2 + 5 + sp3 + xk + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g.DrawString(sp2.Substring(j, 1), fnt, Brushes.Black, xx + x2 + 5 + sp3 + xk + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        ' Here the bar width comes from the numerator: 14 pixels per character
                        ' plus 5, extended by 7 and by wd when a √ widened the numerator. In
                        ' "#√3/2#" the bar runs from x2 + 5 to x2 + 46, and x2 then advances by
                        ' 46.
                        sp3 = (sp1.Length * 14) + 5
                        g.DrawLine(pen1b, xx + x2 + 5, 25 + yy - 12, xx + x2 + sp3 + 7 + wd, 25 + yy - 12)
                        x2 = x2 + sp3 + 7 + 5 + wd - 5
                        c = c + sp1.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in the normal font on the text line.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x2, yy)
                ' A character whose Shift_JIS byte count equals its length is half-width and costs
                ' 14 pixels and 1 unit. Otherwise it is full-width and costs 28 pixels and 2
                ' units, except ° which advances only 12 pixels but still counts 2 units.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x2 = x2 + 14
                    c = c + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x2 = x2 + 12
                    Else
                        x2 = x2 + 28
                    End If
                    c = c + 2
                End If
            End If
            ' 指定数字以降にならないとき  su=何文字で改行するか
            If c >= su * 2 Or x2 > 27 * su Then
                ' Mid(st, 2, 1) is the character after the current token. If it is one of these
                ' punctuation marks, it is drawn at the end of the closing line instead of
                ' starting the next one. It is then dropped here together with the current
                ' character, with one space added so the pass count still fits.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x2, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                c = 0
                yy = yy + gyoukan
                x2 = 0
            End If
            ' Drops the current character, or the closing marker of a span token, so the next pass
            ' sees the following token.
            st = st.Remove(0, 1)
        Next
        gk.Dispose()
        imgk.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup, measurements and line breaking as gyou2, case for case, but every glyph, line,
    ''' arc and bracket image goes to g3 and so into the 300-pixel-wide img3. A change to the markup
    ''' handling in one routine has to be made in the other to keep their output matching.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim imgk As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(imgk)
        Dim x2, ser, gyoukan, i, j, k, c, wd, x1, xpos, xfugou, xk, sp3, xe As Integer
        Dim sti, sp1, sp2 As String
        '1行列用sub
        gyoukan = 40
        yy = 12 + yy
        x2 = 0
        c = 0
        For ser = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + x2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x2 = x2 + 22
                Else
                    x2 = x2 + 15
                End If
                c = c + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + x2 + 3, yy)
                x2 = x2 + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(imgk, xx + x2 + 5, yy - 12, 50, 200)
                x2 = x2 + 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(imgk, xx + x2 + 3, yy - 12, 50, 200)
                x2 = x2 + 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(imgk, xx + x2 + 5, yy - 12, 50, 200)
                x2 = x2 + 11
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(imgk, xx + x2 + 3, yy - 12, 50, 200)
                x2 = x2 + 14 - 5 + 3
                c = c + 1
            ElseIf Strings.Left(st, 1) = "&" Then ' ルートの data例:&√8&
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("&")
                sti = Strings.Left(st, i)
                sp1 = ""
                For k = 1 To sti.Length + 2
                    sp1 = sp1 + Chr(32)
                Next
                st = st.Remove(0, i) + sp1
                g3.DrawString("√", fnt, Brushes.Black, xx + x2 + 3, yy)
                g3.DrawString(sti, fnt, Brushes.Black, xx + x2 + 3 + 19, yy)
                x2 = x2 + sti.Length * 16 + 24
                c = c + sti.Length + 1
                g3.DrawLine(pen1b, xx + x2 - sti.Length * 16, yy + 1, xx + x2, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then ' 大かっこ/√   ○○(√@8$1$) 文字を"$"で挟む"√"の印は"@"
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("@")
                sti = Strings.Left(st, i)
                sp1 = ""
                For k = 1 To sti.Length + 2
                    sp1 = sp1 + Chr(32)
                Next
                st = st.Remove(0, i) + sp1
                g3.DrawString(sti, fnt, Brushes.Black, xx + x2 + 3, yy)
                x2 = x2 + sti.Length * 16
                c = c + sti.Length
            ElseIf Strings.Left(st, 1) = "¢" Then 'data例:¢AB¢
                '( )を含めた□全体と文字を"¢""¢"で挟む
                st = st.Remove(0, 1) + "   "
                i = st.IndexOf("¢")
                sti = Strings.Left(st, i)
                sp1 = ""
                For k = 1 To sti.Length + 2
                    sp1 = sp1 + Chr(32)
                Next
                st = st.Remove(0, i) + sp1
                g3.DrawString(sti, fnt, Brushes.Black, xx + x2 + 3, yy)
                x2 = x2 + sti.Length * 16
                c = c + sti.Length
                g3.DrawArc(pen1b, xx + x2 - sti.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + x2 + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + x2 + 3, yy + 8)
                x2 = x2 + 17
                c = c + 1
            ElseIf Strings.Left(st, 1) = "^" Then ' 上つき小文字
                g3.DrawString("2", fntt, Brushes.Black, xx + x2 + 3, yy)
                x2 = x2 + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then ' ^2
                g3.DrawString("2", fntt, Brushes.Black, xx + x2 + 3, yy - 12)
                x2 = x2 + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then ' ^3
                g3.DrawString("3", fntt, Brushes.Black, xx + x2 + 3, yy - 12)
                x2 = x2 + 12
                c = c + 1
            ElseIf Strings.Left(st, 1) = "#" Then ' params分数 '2014/04/02  #2/AB/#
                st = st.Remove(0, 1) + "  "
                i = st.IndexOf("/")
                sp1 = Strings.Left(st, i)
                st = st.Remove(0, i + 1) + "                   　  "
                i = st.IndexOf("#")
                sp2 = Strings.Left(st, i)
                st = st.Remove(0, i) + "                    　 "
                x2 = x2 + 2
                If sp1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + x2, yy)
                    x2 = x2 + 15
                    c = c + 1
                ElseIf sp2 = "1" Then
                    g3.DrawString(sp1, fnt, Brushes.Black, xx + x2, yy)
                    x2 = x2 + sp1.Length * 15
                    c = c + sp1.Length
                Else
                    If sp1.Length < sp2.Length Then
                        sp3 = (sp2.Length - sp1.Length) * 7
                        xpos = xx + x2 + 5
                        wd = 0
                        x1 = 0
                        xe = 0
                        xk = 0
                        xfugou = 0
                        For k = 0 To sp1.Length - 1
                            If sp1.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, xpos, yy - 12)
                                x1 = xpos + 15 + 5          ' / の前　平方根の線の開始位置
                                xpos = xpos + 15 + 2        ' 　　　　 ルート位置
                                wd = 6                      ' √がある場合
                                xk = 2
                            ElseIf sp1.Substring(k, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, xpos + sp3, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, xpos + sp3, yy - 4)
                                xpos = xpos + 14
                            ElseIf sp1.Substring(k, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xpos + sp3 + 4, yy - 12)
                                xpos = xpos + 10
                            Else
                                If sp1.Substring(k, 1) >= "a" And sp1.Substring(k, 1) <= "z" Then
                                    g3.DrawString(sp1.Substring(k, 1), fntcc, Brushes.Black, xpos + sp3, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(sp1.Substring(k, 1), fnt, Brushes.Black, xpos + sp3, yy - 12)
                                End If
                                xpos = xpos + 14
                            End If
                            If wd = 6 Then
                                If sp1.Substring(k, 1) = "+" Or sp1.Substring(k, 1) = "-" Then
                                    xfugou = xpos + 5 - 14 ' ±の位置に戻す
                                End If
                            End If
                        Next
                        For j = 0 To sp2.Length - 1 ' 分母のpoint
                            If sp2.Substring(j, 1) >= "a" And sp2.Substring(j, 1) <= "z" Then
                                g3.DrawString(sp2.Substring(j, 1), fntcc, Brushes.Black, xx + x2 + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sp2.Substring(j, 1), fnt, Brushes.Black, xx + x2 + 5 + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        sp3 = (sp2.Length * 13) + 5
                        g3.DrawLine(pen1b, xx + x2 + 5, 25 + yy - 12, xx + x2 + sp3 + 13, 25 + yy - 12)
                        x2 = x2 + sp3 + 7 + 5
                        c = c + sp2.Length + 1
                    Else
                        sp3 = (sp1.Length - sp2.Length) * 7
                        xpos = xx + x2 + 5
                        wd = 0
                        x1 = 0
                        xe = 0
                        xk = 0
                        xfugou = 0
                        For k = 0 To sp1.Length - 1
                            If sp1.Substring(k, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, xpos, yy - 12)
                                x1 = xpos + 15 + 5          ' / の前　平方根の線の開始位置
                                xpos = xpos + 15 + 2        ' 　　　　 ルート位置
                                wd = 6                     ' √がある場合
                                xk = 2                     ' 符号
                            ElseIf sp1.Substring(k, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, xpos, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, xpos, yy - 4)
                                xpos = xpos + 14
                            ElseIf sp1.Substring(k, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xpos + 4, yy - 12)
                                xpos = xpos + 10
                            Else
                                If sp1.Substring(k, 1) >= "a" And sp1.Substring(k, 1) <= "z" Then
                                    g3.DrawString(sp1.Substring(k, 1), fntcc, Brushes.Black, xpos, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(sp1.Substring(k, 1), fnt, Brushes.Black, xpos, yy - 12)
                                End If
                                xpos = xpos + 14
                            End If
                            If wd = 6 Then
                                If sp1.Substring(k, 1) = "+" Or sp1.Substring(k, 1) = "-" Then
                                    xfugou = xpos + 5 - 14 ' ±の位置に戻す
                                End If
                            End If
                        Next
                        If wd = 6 Then
                            xe = xpos + 5
                            If xe > xfugou And xfugou > 0 Then
                                g3.DrawLine(pen1b, x1, yy - 11, xfugou, yy - 11) ' 分子の上線の表示
                            Else
                                g3.DrawLine(pen1b, x1, yy - 11, xe, yy - 11)
                            End If
                        End If
                        For j = 0 To sp2.Length - 1
                            If sp2.Substring(j, 1) >= "a" And sp2.Substring(j, 1) <= "z" Then
                                g3.DrawString(sp2.Substring(j, 1), fntcc, Brushes.Black, xx + x2 + 5 + sp3 + xk + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sp2.Substring(j, 1), fnt, Brushes.Black, xx + x2 + 5 + sp3 + xk + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        sp3 = (sp1.Length * 14) + 5
                        g3.DrawLine(pen1b, xx + x2 + 5, 25 + yy - 12, xx + x2 + sp3 + 7 + wd, 25 + yy - 12)
                        x2 = x2 + sp3 + 7 + 5 + wd - 5
                        c = c + sp1.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + x2, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x2 = x2 + 14
                    c = c + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x2 = x2 + 12
                    Else
                        x2 = x2 + 28
                    End If
                    c = c + 2
                End If
            End If
            ' 指定数字以降にならないとき  su=何文字で改行するか
            If c >= su * 2 Or x2 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + x2, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                c = 0
                yy = yy + gyoukan
                x2 = 0
            End If
            st = st.Remove(0, 1)
        Next
        gk.Dispose()
        imgk.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the slots in order. For each of the 30, it reads the slot's box, gets a generated
    ''' problem from kensaku and stores its two parts in mondai(i) and monkotas(i).
    ''' </summary>
    Sub mon1()
        Dim s As Integer
        Dim str1, retstr, retstr2 As String
        Dim kensawk As Boolean = False
        Dim kotai(2) As String
        ' s fixes the slot count at 30, matching ComboBox1 to ComboBox30.
        str1 = ""
        s = 30
        Dim i As Integer
        ' Clearing mondai first makes the duplicate check below compare only against slots already
        ' filled in this run, since the later slots are still empty.
        For i = 1 To s
            mondai(i) = ""
        Next
        For i = 1 To s
            kensawk = True
            ' Each pass of the Do loop calls kensaku, and with it the Form11 method, again for the
            ' same slot. The loop ends only once the result is empty or differs from every earlier
            ' slot.
            Do While kensawk = True
                retstr = ""
                retstr2 = ""
                kensawk = False
                ' The cases differ only in which combo box supplies the type code.
                Select Case i
                    Case 1
                        str1 = ComboBox1.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 2
                        str1 = ComboBox2.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 3
                        str1 = ComboBox3.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 4
                        str1 = ComboBox4.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 5
                        str1 = ComboBox5.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 6
                        str1 = ComboBox6.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 7
                        str1 = ComboBox7.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 8
                        str1 = ComboBox8.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 9
                        str1 = ComboBox9.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 10
                        str1 = ComboBox10.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 11
                        str1 = ComboBox11.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 12
                        str1 = ComboBox12.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 13
                        str1 = ComboBox13.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 14
                        str1 = ComboBox14.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 15
                        str1 = ComboBox15.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 16
                        str1 = ComboBox16.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 17
                        str1 = ComboBox17.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 18
                        str1 = ComboBox18.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 19
                        str1 = ComboBox19.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 20
                        str1 = ComboBox20.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 21
                        str1 = ComboBox21.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 22
                        str1 = ComboBox22.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 23
                        str1 = ComboBox23.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 24
                        str1 = ComboBox24.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 25
                        str1 = ComboBox25.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 26
                        str1 = ComboBox26.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 27
                        str1 = ComboBox27.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 28
                        str1 = ComboBox28.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 29
                        str1 = ComboBox29.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                    Case 30
                        str1 = ComboBox30.Text
                        kotai = kensaku(str1)
                        retstr = kotai(0)
                        retstr2 = kotai(1)
                End Select
                Dim k As Integer
                ' An empty result never counts as a duplicate, so a slot with no valid type stays
                ' empty without retrying. Only the main text is compared, so two slots may still
                ' share the same monkotas value.
                For k = 1 To s - 1
                    If retstr <> "" AndAlso retstr = mondai(k) Then
                        kensawk = True
                    End If
                Next k
            Loop
            ' The accepted pair is stored only after the loop, so mondai(i) stays empty during its
            ' own duplicate checks.
            mondai(i) = retstr
            monkotas(i) = retstr2
        Next i
    End Sub
    ''' <summary>
    ''' Maps a type code to one of Form11's insubunkai methods. It returns Form11's dai in element 0
    ''' and kota in element 1, read straight after that call. Codes other than A1 to A7, including
    ''' an empty string, skip Form11 and return two empty strings; element 2 is never set.
    ''' </summary>
    Function kensaku(ByVal st As String) As String()
        Dim ret(2) As String
        ret(0) = ""
        ret(1) = ""

        Select Case st
            Case "A1"
                Form11.insubunkai11()
                ret(0) = Form11.dai
                ret(1) = Form11.kota
            Case "A2"
                Form11.insubunkai12()
                ret(0) = Form11.dai
                ret(1) = Form11.kota
            Case "A3"
                Form11.insubunkai13()
                ret(0) = Form11.dai
                ret(1) = Form11.kota
            Case "A4"
                Form11.insubunkai14()
                ret(0) = Form11.dai
                ret(1) = Form11.kota
            Case "A5"
                Form11.insubunkai15()
                ret(0) = Form11.dai
                ret(1) = Form11.kota
            Case "A6"
                Form11.insubunkai16()
                ret(0) = Form11.dai
                ret(1) = Form11.kota
            Case "A7"
                Form11.insubunkai17()
                ret(0) = Form11.dai
                ret(1) = Form11.kota
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Builds the problem set with mon1, then closes Form16 and Form17 and shows them again. Both
    ''' are therefore shown only after mondai and monkotas are filled, and an open default instance
    ''' is replaced by a fresh one whose Load runs again.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        '問題を選ぶ()
        mon1()

        Form16.Close()
        Form16.Show()

        Form17.Close()
        Form17.Show()
    End Sub

    ''' <summary>
    ''' Closing this form also closes both forms opened by Button1.
    ''' </summary>
    Private Sub Form15_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form16.Close()
        Form17.Close()
    End Sub

    ''' <summary>
    ''' Copies the choice in ComboBox31 into slots 1 to 5. Button3 to Button7 below do the same for
    ''' ComboBox32 to ComboBox36 and the next blocks of five slots, up to slot 30.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim a1 As String = ComboBox31.Text
        ComboBox1.Text = a1
        ComboBox2.Text = a1
        ComboBox3.Text = a1
        ComboBox4.Text = a1
        ComboBox5.Text = a1
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim a1 As String = ComboBox32.Text
        ComboBox6.Text = a1
        ComboBox7.Text = a1
        ComboBox8.Text = a1
        ComboBox9.Text = a1
        ComboBox10.Text = a1
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim a1 As String = ComboBox33.Text
        '挿入
        ComboBox11.Text = a1
        ComboBox12.Text = a1
        ComboBox13.Text = a1
        ComboBox14.Text = a1
        ComboBox15.Text = a1
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim a1 As String = ComboBox34.Text
        '挿入
        ComboBox16.Text = a1
        ComboBox17.Text = a1
        ComboBox18.Text = a1
        ComboBox19.Text = a1
        ComboBox20.Text = a1
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim a1 As String = ComboBox35.Text
        '挿入
        ComboBox21.Text = a1
        ComboBox22.Text = a1
        ComboBox23.Text = a1
        ComboBox24.Text = a1
        ComboBox25.Text = a1
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim a1 As String = ComboBox36.Text
        '挿入
        ComboBox26.Text = a1
        ComboBox27.Text = a1
        ComboBox28.Text = a1
        ComboBox29.Text = a1
        ComboBox30.Text = a1
    End Sub

    ''' <summary>
    ''' Saves the 30 slot choices as one line in the file named in ComboBox37 inside dataIN11, each
    ''' value followed by a comma, e.g. "A1,A3,,A7," for the first four slots. Empty slots keep
    ''' their place as empty fields, and the file is overwritten in Shift_JIS.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim r As StreamWriter = Nothing
        ' The folder is resolved against the process's current directory, so it moves with the
        ' working directory.
        Dim stf As String = Path.GetFullPath(".\dataIN11\")

        If System.IO.Directory.Exists(stf) = False Then
            MessageBox.Show("フォルダー[" + stf + "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(stf)
        End If

        If ComboBox37.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
        Else
            Try

                r = New StreamWriter(stf + ComboBox37.Text, False, Encoding.GetEncoding("shift_jis"))
                ' The order of these writes fixes the file format: field n holds slot n + 1, which
                ' Button9 relies on when it reads fields back by position.
                r.Write(ComboBox1.Text + ",")
                r.Write(ComboBox2.Text + ",")
                r.Write(ComboBox3.Text + ",")
                r.Write(ComboBox4.Text + ",")
                r.Write(ComboBox5.Text + ",")
                r.Write(ComboBox6.Text + ",")
                r.Write(ComboBox7.Text + ",")
                r.Write(ComboBox8.Text + ",")
                r.Write(ComboBox9.Text + ",")
                r.Write(ComboBox10.Text + ",")
                r.Write(ComboBox11.Text + ",")
                r.Write(ComboBox12.Text + ",")
                r.Write(ComboBox13.Text + ",")
                r.Write(ComboBox14.Text + ",")
                r.Write(ComboBox15.Text + ",")
                r.Write(ComboBox16.Text + ",")
                r.Write(ComboBox17.Text + ",")
                r.Write(ComboBox18.Text + ",")
                r.Write(ComboBox19.Text + ",")
                r.Write(ComboBox20.Text + ",")
                r.Write(ComboBox21.Text + ",")
                r.Write(ComboBox22.Text + ",")
                r.Write(ComboBox23.Text + ",")
                r.Write(ComboBox24.Text + ",")
                r.Write(ComboBox25.Text + ",")
                r.Write(ComboBox26.Text + ",")
                r.Write(ComboBox27.Text + ",")
                r.Write(ComboBox28.Text + ",")
                r.Write(ComboBox29.Text + ",")
                r.Write(ComboBox30.Text + ",")

            Catch ex As Exception
                ' Any failure, such as a name the file system rejects, is reported with its
                ' message; the Finally block closes the writer whether or not the writes finished.
                MessageBox.Show(ex.Message, "保存できませんでした。")
            Finally
                If r IsNot Nothing Then
                    r.Close()
                    '後始末
                    r.Dispose()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Loads a file written by Button8. Only its first line is read and split on commas, and fields
    ''' 0 to 29 go to slots 1 to 30; the trailing empty field after the last comma is ignored.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim wref As StreamReader = Nothing
        Dim stf As String = Path.GetFullPath(".\dataIN11\")
        Dim strs() As String
        If ComboBox38.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
        Else
            stf = stf + ComboBox38.Text
            Try
                '呼込み
                wref = New StreamReader(stf, Encoding.GetEncoding("shift_jis"))
                ' An empty file makes ReadLine return Nothing, and a line with fewer than 30
                ' fields ends in an index error. Both are caught and reported, and slots assigned
                ' before the failure keep their new values.
                strs = wref.ReadLine.Split(","c)

                ComboBox1.Text = strs(0)
                ComboBox2.Text = strs(1)
                ComboBox3.Text = strs(2)
                ComboBox4.Text = strs(3)
                ComboBox5.Text = strs(4)
                ComboBox6.Text = strs(5)
                ComboBox7.Text = strs(6)
                ComboBox8.Text = strs(7)
                ComboBox9.Text = strs(8)
                ComboBox10.Text = strs(9)
                ComboBox11.Text = strs(10)
                ComboBox12.Text = strs(11)
                ComboBox13.Text = strs(12)
                ComboBox14.Text = strs(13)
                ComboBox15.Text = strs(14)
                ComboBox16.Text = strs(15)
                ComboBox17.Text = strs(16)
                ComboBox18.Text = strs(17)
                ComboBox19.Text = strs(18)
                ComboBox20.Text = strs(19)
                ComboBox21.Text = strs(20)
                ComboBox22.Text = strs(21)
                ComboBox23.Text = strs(22)
                ComboBox24.Text = strs(23)
                ComboBox25.Text = strs(24)
                ComboBox26.Text = strs(25)
                ComboBox27.Text = strs(26)
                ComboBox28.Text = strs(27)
                ComboBox29.Text = strs(28)
                ComboBox30.Text = strs(29)

            Catch ex As Exception
                MessageBox.Show(ex.Message, "呼込できませんでした。")
            Finally
                '後始末
                If wref IsNot Nothing Then
                    wref.Close()
                    wref.Dispose()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Each mouse move over either file box lists every file in dataIN11 again into both ComboBox37
    ''' and ComboBox38, creating the folder first if needed, so the lists pick up files saved since
    ''' the last move.
    ''' </summary>
    Private Sub ComboBox37_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox37.MouseMove
        Dim stf As String = Path.GetFullPath(".\dataIN11\")

        If System.IO.Directory.Exists(stf) = False Then
            MessageBox.Show("フォルダー[" + stf + "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(stf)
        End If
        ' Clearing both lists before adding keeps them from growing on every move.
        ComboBox37.Items.Clear()
        ComboBox38.Items.Clear()
        Dim files As String() = System.IO.Directory.GetFiles(stf)
        Dim file As String
        For Each file In files
            ComboBox37.Items.Add(System.IO.Path.GetFileName(file))
        Next

        For Each file1 As String In files
            ComboBox38.Items.Add(System.IO.Path.GetFileName(file1))
        Next


    End Sub

    ''' <summary>
    ''' Same refresh as the ComboBox37 handler, so hovering over either box updates both lists.
    ''' </summary>
    Private Sub ComboBox38_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox38.MouseMove
        Dim stf As String = Path.GetFullPath(".\dataIN11\")

        If System.IO.Directory.Exists(stf) = False Then
            MessageBox.Show("フォルダー[" + stf + "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(stf)
        End If
        ComboBox37.Items.Clear()
        ComboBox38.Items.Clear()
        Dim files As String() = System.IO.Directory.GetFiles(stf)
        Dim file As String
        For Each file In files
            ComboBox37.Items.Add(System.IO.Path.GetFileName(file))
        Next

        For Each file1 As String In files
            ComboBox38.Items.Add(System.IO.Path.GetFileName(file1))
        Next

    End Sub

    ''' <summary>
    ''' Fills the 30 slot boxes and the six block boxes with the same seven type codes, A1 to A7,
    ''' the only codes kensaku acts on; the two file boxes are filled by the mouse-move handlers
    ''' instead.
    ''' </summary>
    Private Sub Form15_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '挿入
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        ComboBox5.Items.Clear()
        ComboBox6.Items.Clear()
        ComboBox7.Items.Clear()
        ComboBox8.Items.Clear()
        ComboBox9.Items.Clear()
        ComboBox10.Items.Clear()
        ComboBox11.Items.Clear()
        ComboBox12.Items.Clear()
        ComboBox13.Items.Clear()
        ComboBox14.Items.Clear()
        ComboBox15.Items.Clear()
        ComboBox16.Items.Clear()
        ComboBox17.Items.Clear()
        ComboBox18.Items.Clear()
        ComboBox19.Items.Clear()
        ComboBox20.Items.Clear()
        ComboBox21.Items.Clear()
        ComboBox22.Items.Clear()
        ComboBox23.Items.Clear()
        ComboBox24.Items.Clear()
        ComboBox25.Items.Clear()
        ComboBox26.Items.Clear()
        ComboBox27.Items.Clear()
        ComboBox28.Items.Clear()
        ComboBox29.Items.Clear()
        ComboBox30.Items.Clear()
        ComboBox31.Items.Clear()
        ComboBox32.Items.Clear()
        ComboBox33.Items.Clear()
        ComboBox34.Items.Clear()
        ComboBox35.Items.Clear()
        ComboBox36.Items.Clear()

        Dim data4 As String() = {"A1", "A2", "A3", "A4", "A5", "A6", "A7"}
        ComboBox1.Items.AddRange(data4)
        ComboBox2.Items.AddRange(data4)
        ComboBox3.Items.AddRange(data4)
        ComboBox4.Items.AddRange(data4)
        ComboBox5.Items.AddRange(data4)
        ComboBox6.Items.AddRange(data4)
        ComboBox7.Items.AddRange(data4)
        ComboBox8.Items.AddRange(data4)
        ComboBox9.Items.AddRange(data4)
        ComboBox10.Items.AddRange(data4)
        ComboBox11.Items.AddRange(data4)
        ComboBox12.Items.AddRange(data4)
        ComboBox13.Items.AddRange(data4)
        ComboBox14.Items.AddRange(data4)
        ComboBox15.Items.AddRange(data4)
        ComboBox16.Items.AddRange(data4)
        ComboBox17.Items.AddRange(data4)
        ComboBox18.Items.AddRange(data4)
        ComboBox19.Items.AddRange(data4)
        ComboBox20.Items.AddRange(data4)
        ComboBox21.Items.AddRange(data4)
        ComboBox22.Items.AddRange(data4)
        ComboBox23.Items.AddRange(data4)
        ComboBox24.Items.AddRange(data4)
        ComboBox25.Items.AddRange(data4)
        ComboBox26.Items.AddRange(data4)
        ComboBox27.Items.AddRange(data4)
        ComboBox28.Items.AddRange(data4)
        ComboBox29.Items.AddRange(data4)
        ComboBox30.Items.AddRange(data4)
        ComboBox31.Items.AddRange(data4)
        ComboBox32.Items.AddRange(data4)
        ComboBox33.Items.AddRange(data4)
        ComboBox34.Items.AddRange(data4)
        ComboBox35.Items.AddRange(data4)
        ComboBox36.Items.AddRange(data4)
    End Sub
End Class
