' Lets the user choose one generator code per slot for 30 slots, build a dai and kota string pair
' for each slot, and save or reload the slot choices as a comma-separated file. On load, the 30
' slot combo boxes and six group selectors are filled with the codes A1 to A7 and B1 to B7, and
' Button2 to Button7 each copy one group selector into five slots. Button1 runs mon1, which sends
' each slot's code through kensaku to a method on Form11 or Form21, retries repeats, and stores
' the pairs in mondai and monkotas before Form26 and Form27 are closed and shown again. gyou2 and
' gyou23 lay out a marked-up string as wrapped text with fractions, root signs, stacked signs,
' tall brackets and small digits, onto img and img3 respectively.
Imports System.IO
Imports System.Text

Public Class Form25
    ''' <summary>
    ''' canvas is a 1300 by 1935 bitmap with gc bound to it, and kotacan1 and g4can1 likewise get
    ''' their own Graphics when the form is constructed; being Public, canvas, gc, kotacan1 and
    ''' g4can1 can be reached from other forms.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public kotacan1 As New Bitmap(600, 600)
    Dim gc1 As Graphics = Graphics.FromImage(kotacan1)
    Public g4can1 As New Bitmap(600, 50)
    Dim g4c1 As Graphics = Graphics.FromImage(g4can1)

    ''' <summary>
    ''' img is the surface gyou2 draws onto through g, and img3 the one gyou23 draws onto through
    ''' g3. Each Graphics is created once with the form and keeps drawing into the same bitmap, and
    ''' neither method clears it, so text from successive calls piles up unless the caller clears
    ''' the bitmap.
    ''' </summary>
    Public img As New Bitmap(1300, 600)
    Dim g As Graphics = System.Drawing.Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = System.Drawing.Graphics.FromImage(img2)
    Public img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = System.Drawing.Graphics.FromImage(img3)
    Dim img4 As New Bitmap(600, 600)
    Dim g4 As Graphics = System.Drawing.Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' The hard-coded advances in gyou2 and gyou23 assume these faces: fnt at 20 pt for ordinary
    ''' characters, fntcc at 22 pt italic for a..z, and fntt at 12 pt for the small digits. Changing
    ''' a size here changes the glyphs but not the spacing between them.
    ''' </summary>
    Dim fntcm As New System.Drawing.Font("Times New Roman", 23)
    Dim fnts As New System.Drawing.Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New System.Drawing.Font("ＭＳ 明朝", 20)
    Dim fntn As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New System.Drawing.Font("Times New Roman", 26)
    Dim fntcc As New System.Drawing.Font("Times New Roman", 22, FontStyle.Italic)

    Dim fntg As New System.Drawing.Font("ＭＳ 明朝", 16)
    Dim fntgi As New System.Drawing.Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New System.Drawing.Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New System.Drawing.Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New System.Drawing.Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New System.Drawing.Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' Of these pens, gyou2 and gyou23 draw only with pen1b, for root overlines, fraction bars and
    ''' the arc of the ¢ markup.
    ''' </summary>
    Dim pen1b As New System.Drawing.Pen(Color.Black, 1)
    Dim pen2b As New System.Drawing.Pen(Color.Black, 2)
    Dim pen3b As New System.Drawing.Pen(Color.Black, 3)
    Dim pen4b As New System.Drawing.Pen(Color.Black, 4)
    Dim hpen As New System.Drawing.Pen(Color.Black, 1)
    Dim npen As New System.Drawing.Pen(Color.Black, 1)
    Dim pen1r As New Pen(System.Drawing.Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' mon1 fills mondai and monkotas at indices 1 to 30, with the dai and kota strings from
    ''' kensaku at matching indices.
    ''' </summary>
    Public monkota(100) As String
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monnum As Integer
    Public dai As String
    Public kota As String
    Public dai1 As String
    Public dai2 As String
    Public zan1 As String
    Public zan2 As String
    Public za(100) As String
    Public kota1 As String
    Public kota2 As String
    Public kota11 As String
    Public kota22 As String
    ''' <summary>
    ''' Counts the bytes stTarget takes in Shift_JIS, where a half-width character takes one byte
    ''' and a full-width one two, so LenB("A") is 1 and LenB("あ") is 2. gyou2 and gyou23 compare
    ''' this count with Length to tell whether a character is full width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer:
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". iLength must not be negative,
    ''' because Substring then throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        'iLengthが長かったら自分自身を取得
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer:
    ''' sLeft("abcde", 2) gives "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        'iLengthが長かったら自分自身を取得
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        'su文字当たりで改行する。
        Dim stx1 As Integer
        Dim i, j, pos As Integer
        Dim xr, hs, hmx, hmx1, hmx2, hmx3, hmx4, ruix, ruix2 As Integer
        Dim st1, st2 As String
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        ' hs is the line pitch. The 12 px added to yy leaves room for numerators and raised
        ' digits, which are drawn up to 14 px above the line's y.
        hs = 40
        yy = yy + 12

        j = 0
        xr = 0
        ' The pass count is fixed from st's starting length. Each pass removes one character at
        ' its end, and every branch that uses up more than one character pads st with spaces. That
        ' way, the passes left over still find a character to remove instead of calling Remove on
        ' an empty string.
        For i = 1 To st.Length
            ' Letters a..z use the italic face, advance 15 px (22 px for m and w) and count as one
            ' half-width unit each.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + j, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    j = j + 22
                Else
                    j = j + 15
                End If
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, (xx + j) + 3, yy)
                j = j + 12
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The scratch bitmap is cleared to white first, or the previous bracket would stay
                ' under the new glyph. Because that white background is copied too, the 50 by 200
                ' box paints over anything already drawn in that area of img.
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + j + 5, yy - 12, 50, 200)
                j = j + 11
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fnt, Brushes.Black, -4, 0)
                ' A closing bracket is placed 2 px further left than an opening one and advances
                ' 12 px (14 - 5 + 3), against 11 px for an opening bracket.
                g.DrawImage(img5, xx + j + 3, yy - 12, 50, 200)
                j = j + 14 - 5 + 3
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + j + 5, yy - 12, 50, 200)
                j = j + 11
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + j + 3, yy - 12, 50, 200)
                j = j + 14 - 5 + 3
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "&" Then

                st = st.Remove(0, 1) + "   "
                pos = st.IndexOf("&")
                st1 = Strings.Left(st, pos)
                st2 = ""
                ' Padding for the pass count: for &12&, four characters are used in one pass,
                ' leaving three passes spare. The 3 spaces added above plus the 2 + 2 added here
                ' cover them, and the spare spaces are drawn as blanks after the real text.
                For k = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, pos) + st2
                ' For &3&, the root is drawn at old j+3 and the 3 at old j+22. j then grows by 16
                ' + 24 = 40, and the overline runs from old j+24 to old j+40, 1 px below the
                ' line's y, across the top of the text. xr grows by the text length plus 1 for the
                ' root.
                g.DrawString("√", fnt, Brushes.Black, xx + j + 3, yy)
                g.DrawString(st1, fnt, Brushes.Black, xx + j + 3 + 19, yy)
                j = j + (st1.Length * 16) + 24
                xr = xr + st1.Length + 1
                g.DrawLine(pen1b, xx + j - st1.Length * 16, yy + 1, xx + j, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                pos = st.IndexOf("@")
                st1 = Strings.Left(st, pos)
                st2 = ""
                For k = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, pos) + st2
                g.DrawString(st1, fnt, Brushes.Black, xx + j + 3, yy)
                j = j + (st1.Length * 16)
                xr = xr + st1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                pos = st.IndexOf("¢")
                st1 = Strings.Left(st, pos)
                st2 = ""
                For k = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, pos) + st2
                g.DrawString(st1, fnt, Brushes.Black, xx + j + 3, yy)
                j = j + (st1.Length * 16)
                xr = xr + st1.Length
                ' For ¢AB¢, j grows by 32 and the arc's 24 by 10 box starts at new j - 16 - 8. Its
                ' centre at new j - 12 lies about over the text's middle at new j - 13. A start
                ' angle of 185 with a sweep of 170 keeps only the upper part of the ellipse.
                g.DrawArc(pen1b, xx + j - (st1.Length * 8) - 8, yy - 2, 24, 10, 185, 170)

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks a + drawn 2 px above the line's y and a - drawn 8 px below it, forming
                ' one sign 17 px wide that counts as a single unit.
                g.DrawString("+", fnt, Brushes.Black, xx + j + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + j + 3, yy + 8)
                j = j + 17
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ draws a small 2 the same way ~ draws its 3.
                g.DrawString("2", fntt, Brushes.Black, (xx + j) + 3, yy)
                j = j + 12
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                '2並び添え字
                g.DrawString("2", fntt, Brushes.Black, (xx + j) + 3, yy - 12)
                ' Ò and Ó draw their digit 12 px higher than ^ and ~ do, with the same 12 px
                ' advance.
                j = j + 12
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                '3並び添え字
                g.DrawString("3", fntt, Brushes.Black, (xx + j) + 3, yy - 12)
                j = j + 12
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                '分数は #分子/分母# の形とする。分母が1のときは分子だけを書き、分子が0のときは0を書く。
                st = st.Remove(0, 1) + "  "
                ' The leading # was dropped above. The numerator is everything before the first /,
                ' so a numerator cannot itself contain a /. The numerator and the / are then
                ' stripped, the denominator runs up to the closing #, and st is left starting at
                ' that #, which the removal at the end of the pass takes away.
                pos = st.IndexOf("/")                           ' ’/’ 分子を求める

                st1 = Strings.Left(st, pos)                        ' 分子
                ' The spaces appended here and below, including a full-width space, keep st long
                ' enough for the passes left over after the whole fraction is used up in one pass.
                st = st.Remove(0, pos + 1) + "                   " + "　  "

                pos = st.IndexOf("#")
                st2 = Strings.Left(st, pos)
                st = st.Remove(0, pos) + "                    " + "　 "

                ' A fraction starts 2 px after the previous character.
                j = j + 2

                ' A numerator of exactly "0" is checked before the denominator-1 rule, so #0/1#
                ' draws 0. With denominator 1, the numerator is drawn as one fnt string at 15 px
                ' per character, and markers inside it are not interpreted.
                If st1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + j, yy)
                    j = j + 15
                    xr = xr + 1
                ElseIf st2 = "1" Then
                    g.DrawString(st1, fnt, Brushes.Black, xx + j, yy)
                    j = j + st1.Length * 15
                    xr = xr + st1.Length
                Else

                    ' Every other fraction is drawn with its numerator 12 px above the line's y,
                    ' its denominator 11 px below it and the bar 13 px below it. The longer part
                    ' sets the width, and the shorter part is shifted right by 7 px per character
                    ' of difference to centre it.
                    If st1.Length < st2.Length Then
                        'st1のほうが短い場合
                        '分子を先に計算
                        hmx = (st2.Length - st1.Length) * 7
                        hmx1 = xx + j + 5
                        ruix = 0
                        hmx2 = 0
                        hmx4 = 0
                        ruix2 = 0
                        hmx3 = 0
                        For ii = 0 To st1.Length - 1
                            If st1.Substring(ii, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, hmx1, yy - 12)
                                hmx2 = hmx1 + 15 + 5
                                hmx1 = hmx1 + 15 + 2
                                ruix = 6
                                ruix2 = 2
                            ElseIf st1.Substring(ii, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, hmx1 + hmx, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, hmx1 + hmx, yy - 4)

                                hmx1 = hmx1 + 14
                            ElseIf st1.Substring(ii, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, (hmx1 + hmx) + 4, yy - 12)
                                hmx1 = hmx1 + 10
                            ElseIf st1.Substring(ii, 1) >= "a" And st1.Substring(ii, 1) <= "z" Then
                                g.DrawString(st1.Substring(ii, 1), fntcc, Brushes.Black, (hmx1 + hmx), (yy - 12) - 5 + 2)
                                hmx1 = hmx1 + 14
                            Else
                                g.DrawString(st1.Substring(ii, 1), fnt, Brushes.Black, hmx1 + hmx, yy - 12)
                                hmx1 = hmx1 + 14
                            End If
                            If ruix = 6 Then
                                If st1.Substring(ii, 1) = "+" Or st1.Substring(ii, 1) = "-" Then
                                    hmx3 = hmx1 + 5 - 14
                                End If
                            End If
                        Next

                        ' Denominator characters sit in fixed 15 px cells starting at j+5, with
                        ' a..z in the italic face drawn 3 px higher.
                        For ii = 0 To st2.Length - 1
                            If st2.Substring(ii, 1) >= "a" And st2.Substring(ii, 1) <= "z" Then
                                g.DrawString(st2.Substring(ii, 1), fntcc, Brushes.Black, xx + j + 5 + (15 * ii), 23 + yy - 12 - 5 + 2)
                            Else
                                g.DrawString(st2.Substring(ii, 1), fnt, Brushes.Black, xx + j + 5 + (15 * ii), 23 + yy - 12)
                            End If
                        Next
                        '分数の横線を引く
                        stx1 = st2.Length * 13 + 5
                        ' The bar starts at j+5 and ends at j + 13 × denominator length + 18. For
                        ' #1/23#, stx1 = 31, the bar ends at j+44, j then advances 43, and xr
                        ' grows by the denominator length plus 1.
                        g.DrawLine(pen1b, xx + j + 5, 25 + yy - 12, xx + j + stx1 + 13, 25 + yy - 12)

                        j = j + stx1 + 7 + 5

                        xr = xr + st2.Length + 1
                    Else
                        'st2のほうが短い場合
                        '分子を先に計算
                        hmx = (st1.Length - st2.Length) * 7
                        hmx1 = xx + j + 5
                        ruix = 0
                        hmx2 = 0
                        hmx4 = 0
                        ruix2 = 0
                        hmx3 = 0
                        ' Numerator characters advance 14 px each, 10 px for the small 2 of ^, and
                        ' 17 px for a root sign.
                        For ii = 0 To st1.Length - 1
                            ' A root sign starts an overline. hmx2 marks its left end, 3 px past
                            ' where the next character starts. ruix = 6 lengthens the bar and the
                            ' advance, and ruix2 = 2 shifts the denominator right.
                            If st1.Substring(ii, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, hmx1, yy - 12)
                                hmx2 = hmx1 + 15 + 5
                                hmx1 = hmx1 + 15 + 2
                                ruix = 6
                                ruix2 = 2
                            ElseIf st1.Substring(ii, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, hmx1, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, hmx1, yy - 4)

                                hmx1 = hmx1 + 14
                            ElseIf st1.Substring(ii, 1) = "^" Then
                                g.DrawString("2", fntt, Brushes.Black, (hmx1) + 4, yy - 12)
                                hmx1 = hmx1 + 10
                            ElseIf st1.Substring(ii, 1) >= "a" And st1.Substring(ii, 1) <= "z" Then
                                g.DrawString(st1.Substring(ii, 1), fntcc, Brushes.Black, hmx1, (yy - 12) - 5 + 2)
                                hmx1 = hmx1 + 14
                            Else
                                g.DrawString(st1.Substring(ii, 1), fnt, Brushes.Black, hmx1, yy - 12)
                                hmx1 = hmx1 + 14
                            End If
                            ' hmx3 becomes the point 5 px into the latest + or - written after the
                            ' root, and the overline stops there. A sign written before the root
                            ' is ignored because ruix is still 0 at that point, and a later sign
                            ' replaces an earlier one.
                            If ruix = 6 Then
                                If st1.Substring(ii, 1) = "+" Or st1.Substring(ii, 1) = "-" Then
                                    hmx3 = hmx1 + 5 - 14
                                End If
                            End If
                        Next
                        ' For #√3+1/2# with X = j+5: the root gives hmx2 = X+20, the 3 is drawn at
                        ' X+17, and the + at X+31 sets hmx3 = X+36. The 1 at X+45 leaves hmx1 =
                        ' X+59, so hmx4 = X+64 and the overline covers only the 3, from X+20 to
                        ' X+36 at yy - 11. With no sign after the root, hmx3 stays 0 and the line
                        ' runs to hmx4.
                        If ruix = 6 Then
                            hmx4 = hmx1 + 5
                            If hmx4 > hmx3 And hmx3 > 0 Then
                                g.DrawLine(pen1b, hmx2, yy - 11, hmx3, yy - 11)
                            Else
                                g.DrawLine(pen1b, hmx2, yy - 11, hmx4, yy - 11)
                            End If
                        End If
                        ' Here the denominator is shifted by hmx plus ruix2 and still uses 15 px
                        ' cells.
                        For ii = 0 To st2.Length - 1
                            If st2.Substring(ii, 1) >= "a" And st2.Substring(ii, 1) <= "z" Then
                                g.DrawString(st2.Substring(ii, 1), fntcc, Brushes.Black, xx + j + 5 + hmx + ruix2 + (15 * ii), (23 + yy - 12 - 5 + 2))
                            Else
                                g.DrawString(st2.Substring(ii, 1), fnt, Brushes.Black, xx + j + 5 + hmx + ruix2 + (15 * ii), (23 + yy - 12))
                            End If
                        Next
                        '分数の横線を引く
                        stx1 = st1.Length * 14 + 5
                        ' The bar width comes from the numerator, with stx1 = 14 × length + 5, and
                        ' the bar ends at j + stx1 + 7 + ruix. For #12/3#, stx1 = 33, the bar runs
                        ' from j+5 to j+40 and j advances 40; a root adds 6 to both the bar and
                        ' the advance.
                        g.DrawLine(pen1b, xx + j + 5, 25 + yy - 12, xx + j + stx1 + 7 + ruix, 25 + yy - 12)
                        j = j + stx1 + 7 + 5 + ruix - 5
                        xr = xr + st1.Length + 1
                    End If
                End If

            Else
                ' Any other character is drawn in fnt. A one-byte Shift_JIS character advances 14
                ' px and one unit. A two-byte character advances 28 px and two units, except °
                ' which advances only 12 px while still counting two units.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + j, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    j = j + 14
                    xr = xr + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        j = j + 12
                    Else
                        j = j + 28
                    End If

                    xr = xr + 2
                End If
            End If

            ' A line wraps when xr reaches twice su or when j passes 27 px per su, so su is the
            ' line width in full-width characters. With su = 20, a line breaks after 40 half-width
            ' units or once j exceeds 540 px.
            If xr >= su * 2 Or j > 27 * su Then
                ' Mid(st, 2, 1) is the character after the one just drawn. If it is one of these
                ' four punctuation marks, it is drawn at the end of the current line instead of
                ' starting the next. The appended space and the extra Remove take the mark out of
                ' st within this same pass, keeping the pass count balanced.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + j, yy)
                    st = st + " "

                    st = st.Remove(0, 1)
                End If
                ' The next line restarts at xx, 40 px lower. yy only ever moves down, so lines
                ' that go past img's 600 px height are not visible.
                xr = 0
                yy = yy + hs
                j = 0
            End If
            ' Drops the character or closing marker handled in this pass.
            st = st.Remove(0, 1)

        Next
        ' Only the scratch bitmap and its Graphics are disposed, and g stays usable for later
        ' calls.
        g5.Dispose()
        img5.Dispose()

    End Sub
    ''' <summary>
    ''' Does the same layout as gyou2, with identical markup, spacing and wrapping, but draws into
    ''' the 300 by 600 img3 through g3. The two bodies match line for line apart from the drawing
    ''' target, so a layout change made to one has to be repeated in the other to keep both outputs
    ''' alike.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        'su文字当たりで改行する。
        Dim stx1 As Integer
        Dim i, j, pos As Integer
        Dim xr, hs, hmx, hmx1, hmx2, hmx3, hmx4, ruix, ruix2 As Integer
        Dim st1, st2 As String
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)
        hs = 40
        yy = yy + 12

        j = 0
        xr = 0
        ' As in gyou2, the fixed pass count relies on the space padding added by the branches that
        ' use up more than one character.
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + j, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    j = j + 22
                Else
                    j = j + 15
                End If
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, (xx + j) + 3, yy)
                j = j + 12
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + j + 5, yy - 12, 50, 200)
                j = j + 11
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + j + 3, yy - 12, 50, 200)
                j = j + 14 - 5 + 3
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fnt, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + j + 5, yy - 12, 50, 200)
                j = j + 11
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fnt, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + j + 3, yy - 12, 50, 200)
                j = j + 14 - 5 + 3
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "&" Then

                ' Same &text& handling as gyou2: st is cut back to the closing & and padded by 3
                ' plus the text length plus 2 spaces.
                st = st.Remove(0, 1) + "   "
                pos = st.IndexOf("&")
                st1 = Strings.Left(st, pos)
                st2 = ""
                For k = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, pos) + st2
                g3.DrawString("√", fnt, Brushes.Black, xx + j + 3, yy)
                g3.DrawString(st1, fnt, Brushes.Black, xx + j + 3 + 19, yy)
                j = j + (st1.Length * 16) + 24
                xr = xr + st1.Length + 1
                g3.DrawLine(pen1b, xx + j - st1.Length * 16, yy + 1, xx + j, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                pos = st.IndexOf("@")
                st1 = Strings.Left(st, pos)
                st2 = ""
                For k = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, pos) + st2
                g3.DrawString(st1, fnt, Brushes.Black, xx + j + 3, yy)
                j = j + (st1.Length * 16)
                xr = xr + st1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                pos = st.IndexOf("¢")
                st1 = Strings.Left(st, pos)
                st2 = ""
                For k = 1 To st1.Length + 2
                    st2 = st2 + " "
                Next
                st = st.Remove(0, pos) + st2
                g3.DrawString(st1, fnt, Brushes.Black, xx + j + 3, yy)
                j = j + (st1.Length * 16)
                xr = xr + st1.Length
                g3.DrawArc(pen1b, xx + j - (st1.Length * 8) - 8, yy - 2, 24, 10, 185, 170)

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + j + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + j + 3, yy + 8)
                j = j + 17
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, (xx + j) + 3, yy)
                j = j + 12
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                '2並び添え字
                g3.DrawString("2", fntt, Brushes.Black, (xx + j) + 3, yy - 12)
                j = j + 12
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                '3並び添え字
                g3.DrawString("3", fntt, Brushes.Black, (xx + j) + 3, yy - 12)
                j = j + 12
                xr = xr + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                '分数は #分子/分母# の形とする。分母が1のときは分子だけを書き、分子が0のときは0を書く。
                st = st.Remove(0, 1) + "  "
                pos = st.IndexOf("/")                           ' ’/’ 分子を求める

                st1 = Strings.Left(st, pos)                        ' 分子
                st = st.Remove(0, pos + 1) + "                   " + "　  "

                pos = st.IndexOf("#")
                st2 = Strings.Left(st, pos)
                st = st.Remove(0, pos) + "                    " + "　 "

                j = j + 2

                If st1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + j, yy)
                    j = j + 15
                    xr = xr + 1
                ElseIf st2 = "1" Then
                    g3.DrawString(st1, fnt, Brushes.Black, xx + j, yy)
                    j = j + st1.Length * 15
                    xr = xr + st1.Length
                Else

                    ' Fractions take the same two cases as in gyou2, with the shorter of numerator
                    ' and denominator centred by 7 px per character of difference.
                    If st1.Length < st2.Length Then
                        'st1のほうが短い場合
                        '分子を先に計算
                        hmx = (st2.Length - st1.Length) * 7
                        hmx1 = xx + j + 5
                        ruix = 0
                        hmx2 = 0
                        hmx4 = 0
                        ruix2 = 0
                        hmx3 = 0
                        For ii = 0 To st1.Length - 1
                            If st1.Substring(ii, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, hmx1, yy - 12)
                                hmx2 = hmx1 + 15 + 5
                                hmx1 = hmx1 + 15 + 2
                                ruix = 6
                                ruix2 = 2
                            ElseIf st1.Substring(ii, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, hmx1 + hmx, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, hmx1 + hmx, yy - 4)

                                hmx1 = hmx1 + 14
                            ElseIf st1.Substring(ii, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, (hmx1 + hmx) + 4, yy - 12)
                                hmx1 = hmx1 + 10
                            ElseIf st1.Substring(ii, 1) >= "a" And st1.Substring(ii, 1) <= "z" Then
                                g3.DrawString(st1.Substring(ii, 1), fntcc, Brushes.Black, (hmx1 + hmx), (yy - 12) - 5 + 2)
                                hmx1 = hmx1 + 14
                            Else
                                g3.DrawString(st1.Substring(ii, 1), fnt, Brushes.Black, hmx1 + hmx, yy - 12)
                                hmx1 = hmx1 + 14
                            End If
                            If ruix = 6 Then
                                If st1.Substring(ii, 1) = "+" Or st1.Substring(ii, 1) = "-" Then
                                    hmx3 = hmx1 + 5 - 14
                                End If
                            End If
                        Next

                        For ii = 0 To st2.Length - 1
                            If st2.Substring(ii, 1) >= "a" And st2.Substring(ii, 1) <= "z" Then
                                g3.DrawString(st2.Substring(ii, 1), fntcc, Brushes.Black, xx + j + 5 + (15 * ii), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(st2.Substring(ii, 1), fnt, Brushes.Black, xx + j + 5 + (15 * ii), 23 + yy - 12)
                            End If
                        Next
                        '分数の横線を引く
                        stx1 = st2.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + j + 5, 25 + yy - 12, xx + j + stx1 + 13, 25 + yy - 12)

                        j = j + stx1 + 7 + 5

                        xr = xr + st2.Length + 1
                    Else
                        'st2のほうが短い場合
                        '分子を先に計算
                        hmx = (st1.Length - st2.Length) * 7
                        hmx1 = xx + j + 5
                        ruix = 0
                        hmx2 = 0
                        hmx4 = 0
                        ruix2 = 0
                        hmx3 = 0
                        For ii = 0 To st1.Length - 1
                            If st1.Substring(ii, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, hmx1, yy - 12)
                                hmx2 = hmx1 + 15 + 5
                                hmx1 = hmx1 + 15 + 2
                                ruix = 6
                                ruix2 = 2
                            ElseIf st1.Substring(ii, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, hmx1, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, hmx1, yy - 4)

                                hmx1 = hmx1 + 14
                            ElseIf st1.Substring(ii, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, (hmx1) + 4, yy - 12)
                                hmx1 = hmx1 + 10
                            ElseIf st1.Substring(ii, 1) >= "a" And st1.Substring(ii, 1) <= "z" Then
                                g3.DrawString(st1.Substring(ii, 1), fntcc, Brushes.Black, hmx1, (yy - 12) - 5 + 2)
                                hmx1 = hmx1 + 14
                            Else
                                g3.DrawString(st1.Substring(ii, 1), fnt, Brushes.Black, hmx1, yy - 12)
                                hmx1 = hmx1 + 14
                            End If
                            If ruix = 6 Then
                                If st1.Substring(ii, 1) = "+" Or st1.Substring(ii, 1) = "-" Then
                                    hmx3 = hmx1 + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline ends at the latest + or - after the root when there is one,
                        ' otherwise 5 px past the last numerator character, as traced in gyou2.
                        If ruix = 6 Then
                            hmx4 = hmx1 + 5
                            If hmx4 > hmx3 And hmx3 > 0 Then
                                g3.DrawLine(pen1b, hmx2, yy - 11, hmx3, yy - 11)
                            Else
                                g3.DrawLine(pen1b, hmx2, yy - 11, hmx4, yy - 11)
                            End If
                        End If
                        For ii = 0 To st2.Length - 1
                            If st2.Substring(ii, 1) >= "a" And st2.Substring(ii, 1) <= "z" Then
                                g3.DrawString(st2.Substring(ii, 1), fntcc, Brushes.Black, xx + j + 5 + hmx + ruix2 + (15 * ii), (23 + yy - 12 - 5 + 2))
                            Else
                                g3.DrawString(st2.Substring(ii, 1), fnt, Brushes.Black, xx + j + 5 + hmx + ruix2 + (15 * ii), (23 + yy - 12))
                            End If
                        Next
                        '分数の横線を引く
                        stx1 = st1.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + j + 5, 25 + yy - 12, xx + j + stx1 + 7 + ruix, 25 + yy - 12)
                        j = j + stx1 + 7 + 5 + ruix - 5
                        xr = xr + st1.Length + 1
                    End If
                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + j, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    j = j + 14
                    xr = xr + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        j = j + 12
                    Else
                        j = j + 28
                    End If

                    xr = xr + 2
                End If
            End If

            ' Same wrap rule as gyou2. On the 300 px wide img3, a full line ends near xx + 27 ×
            ' su, so with su = 10 the text stays visible only while xx is under about 30.
            If xr >= su * 2 Or j > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + j, yy)
                    st = st + " "


                    st = st.Remove(0, 1)
                End If
                xr = 0
                yy = yy + hs
                j = 0
            End If
            st = st.Remove(0, 1)

        Next
        g5.Dispose()
        img5.Dispose()

    End Sub
    ''' <summary>
    ''' Clears mondai(1..30) first, so text from an earlier run cannot be matched as a duplicate,
    ''' then fills the slots in order 1 to 30, each from its own combo box. kensaku is called again
    ''' on every retry, so a slot's loop ends only when a call returns text not already stored. The
    ''' generator behind a code therefore has to be able to produce enough distinct texts for every
    ''' slot set to that code.
    ''' </summary>
    Public Sub mon1()
        Dim max As Integer
        Dim st, ans, str As String
        Dim seigo As Boolean
        Dim strr(2) As String

        st = ""
        ' max is the slot count and must match the 30 combo boxes handled in the Select Case
        ' below.
        max = 30
        For i = 1 To max
            mondai(i) = ""
        Next
        For i = 1 To max
            ' Repeats until this slot's problem text differs from all earlier ones. A code that
            ' kensaku does not handle gives an empty problem, which never counts as a duplicate.
            Do

                ' seigo is reset on every retry; if it were not, one duplicate would keep the loop
                ' running for good.
                ans = ""
                str = ""
                seigo = False

                ' The cases differ only in which combo box they read. Each passes that code to
                ' kensaku and takes the first returned string as str and the second as ans.
                Select Case i
                    Case 1
                        st = ComboBox1.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 2
                        st = ComboBox2.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 3
                        st = ComboBox3.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 4
                        st = ComboBox4.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 5
                        st = ComboBox5.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 6
                        st = ComboBox6.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 7
                        st = ComboBox7.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 8
                        st = ComboBox8.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 9
                        st = ComboBox9.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 10
                        st = ComboBox10.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 11
                        st = ComboBox11.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 12
                        st = ComboBox12.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 13
                        st = ComboBox13.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 14
                        st = ComboBox14.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 15
                        st = ComboBox15.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 16
                        st = ComboBox16.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 17
                        st = ComboBox17.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 18
                        st = ComboBox18.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 19
                        st = ComboBox19.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 20
                        st = ComboBox20.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 21
                        st = ComboBox21.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 22
                        st = ComboBox22.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 23
                        st = ComboBox23.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 24
                        st = ComboBox24.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 25
                        st = ComboBox25.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 26
                        st = ComboBox26.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 27
                        st = ComboBox27.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 28
                        st = ComboBox28.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 29
                        st = ComboBox29.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)
                    Case 30
                        st = ComboBox30.Text
                        strr = kensaku(st)
                        str = strr(0)
                        ans = strr(1)

                End Select
                ' The scan runs over mondai(1..29) rather than just the earlier slots. This works
                ' because the entries for this and later slots are still empty from the clearing
                ' above. Once a match sets seigo, the scan continues but the flag stays set.
                For j = 1 To max - 1
                    If str <> "" AndAlso str = mondai(j) Then
                        seigo = True
                    End If
                Next


            Loop Until seigo = False

            ' Slot k of the form lands in mondai(k) and monkotas(k), and index 0 stays unused.
            mondai(i) = str
            monkotas(i) = ans

        Next


    End Sub
    ''' <summary>
    ''' Maps a code to one generator: A1 to A7 call Form11's insubunkai11 to insubunkai17, and B1 to
    ''' B7 call Form21's insubunkai21 to insubunkai27. After the call it reads that form's dai and
    ''' kota, so the call must come before the reads. Returns a three-element array with dai at 0
    ''' and kota at 1, leaving index 2 as Nothing; any other code, including an empty one, gives two
    ''' empty strings.
    ''' </summary>
    Public Function kensaku(ByVal st As String) As String()
        Dim st1, st2 As String
        Dim res(2) As String
        st1 = ""
        st2 = ""

        ' Matching is on the exact text, so a code with stray spaces falls through to the empty
        ' result.
        Select Case st

            Case "A1"
                Form11.insubunkai11()
                st1 = Form11.dai
                st2 = Form11.kota
            Case "A2"
                Form11.insubunkai12()
                st1 = Form11.dai
                st2 = Form11.kota
            Case "A3"
                Form11.insubunkai13()
                st1 = Form11.dai
                st2 = Form11.kota
            Case "A4"
                Form11.insubunkai14()
                st1 = Form11.dai
                st2 = Form11.kota
            Case "A5"
                Form11.insubunkai15()
                st1 = Form11.dai
                st2 = Form11.kota
            Case "A6"
                Form11.insubunkai16()
                st1 = Form11.dai
                st2 = Form11.kota
            Case "A7"
                Form11.insubunkai17()
                st1 = Form11.dai
                st2 = Form11.kota

            Case "B1"
                Form21.insubunkai21()
                st1 = Form21.dai
                st2 = Form21.kota
            Case "B2"
                Form21.insubunkai22()
                st1 = Form21.dai
                st2 = Form21.kota
            Case "B3"
                Form21.insubunkai23()
                st1 = Form21.dai
                st2 = Form21.kota
            Case "B4"
                Form21.insubunkai24()
                st1 = Form21.dai
                st2 = Form21.kota
            Case "B5"
                Form21.insubunkai25()
                st1 = Form21.dai
                st2 = Form21.kota
            Case "B6"
                Form21.insubunkai26()
                st1 = Form21.dai
                st2 = Form21.kota
            Case "B7"
                Form21.insubunkai27()
                st1 = Form21.dai
                st2 = Form21.kota

        End Select
        res(0) = st1
        res(1) = st2
        Return res
    End Function
    ''' <summary>
    ''' Regenerates all 30 pairs, then closes and shows Form26 and Form27, so both appear again only
    ''' after mondai and monkotas hold the new pairs.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()

        Form26.Close()
        Form26.Show()
        Form27.Close()
        Form27.Show()

    End Sub

    ''' <summary>
    ''' Closing this form also closes Form26 and Form27.
    ''' </summary>
    Private Sub Form25_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        '終了時
        Form26.Close()
        Form27.Close()
    End Sub

    ''' <summary>
    ''' Copies the code chosen in ComboBox31 into slots 1 to 5. Button3 to Button7 do the same for
    ''' slots 6 to 10, 11 to 15, 16 to 20, 21 to 25 and 26 to 30, from ComboBox32 to ComboBox36.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ComboBox1.Text = ComboBox31.Text
        ComboBox2.Text = ComboBox31.Text
        ComboBox3.Text = ComboBox31.Text
        ComboBox4.Text = ComboBox31.Text
        ComboBox5.Text = ComboBox31.Text

    End Sub

    ''' <summary>
    ''' ComboBox32 sets slots 6 to 10.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ComboBox6.Text = ComboBox32.Text
        ComboBox7.Text = ComboBox32.Text
        ComboBox8.Text = ComboBox32.Text
        ComboBox9.Text = ComboBox32.Text
        ComboBox10.Text = ComboBox32.Text

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ComboBox11.Text = ComboBox33.Text
        ComboBox12.Text = ComboBox33.Text
        ComboBox13.Text = ComboBox33.Text
        ComboBox14.Text = ComboBox33.Text
        ComboBox15.Text = ComboBox33.Text

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ComboBox16.Text = ComboBox34.Text
        ComboBox17.Text = ComboBox34.Text
        ComboBox18.Text = ComboBox34.Text
        ComboBox19.Text = ComboBox34.Text
        ComboBox20.Text = ComboBox34.Text
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ComboBox21.Text = ComboBox35.Text
        ComboBox22.Text = ComboBox35.Text
        ComboBox23.Text = ComboBox35.Text
        ComboBox24.Text = ComboBox35.Text
        ComboBox25.Text = ComboBox35.Text
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ComboBox26.Text = ComboBox36.Text
        ComboBox27.Text = ComboBox36.Text
        ComboBox28.Text = ComboBox36.Text
        ComboBox29.Text = ComboBox36.Text
        ComboBox30.Text = ComboBox36.Text

    End Sub

    ''' <summary>
    ''' Saves the 30 slot codes under the name in ComboBox37 inside the dataIN22 folder. The file is
    ''' overwritten in Shift_JIS as one line with each code followed by a comma, for example
    ''' B1,B1,A3,...,A7, with no line break. Button9 reads it back.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim sw As System.IO.StreamWriter = Nothing
        Dim fd As String

        ' GetFullPath resolves the relative folder against the process's current directory, which
        ' need not be the executable's folder.
        fd = Path.GetFullPath(".\dataIN22\")


        '指定するフォルダーが存在するか確認する
        If Not System.IO.Directory.Exists(fd) Then
            'フォルダーを作成する
            System.Windows.Forms.MessageBox.Show(
            "フォルダー[" + fd + "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(fd)
        End If
        ' The folder is created before this check, so it exists even when saving is refused for an
        ' empty name.
        If ComboBox37.Text = "" Then
            System.Windows.Forms.MessageBox.Show("ファイル名がありません。")
            Return
        End If

        Try
            ' ComboBox37.Text is appended to the folder path as typed, so a name given without an
            ' extension is saved without one.
            sw = New System.IO.StreamWriter(fd & ComboBox37.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))

            ' Every code, including the 30th, is followed by a comma, so splitting the line gives
            ' 31 fields, the last one empty.
            sw.Write(ComboBox1.Text + ",")
            sw.Write(ComboBox2.Text + ",")
            sw.Write(ComboBox3.Text + ",")
            sw.Write(ComboBox4.Text + ",")
            sw.Write(ComboBox5.Text + ",")

            sw.Write(ComboBox6.Text + ",")
            sw.Write(ComboBox7.Text + ",")
            sw.Write(ComboBox8.Text + ",")
            sw.Write(ComboBox9.Text + ",")
            sw.Write(ComboBox10.Text + ",")

            sw.Write(ComboBox11.Text + ",")
            sw.Write(ComboBox12.Text + ",")
            sw.Write(ComboBox13.Text + ",")
            sw.Write(ComboBox14.Text + ",")
            sw.Write(ComboBox15.Text + ",")
            sw.Write(ComboBox16.Text + ",")
            sw.Write(ComboBox17.Text + ",")
            sw.Write(ComboBox18.Text + ",")
            sw.Write(ComboBox19.Text + ",")
            sw.Write(ComboBox20.Text + ",")

            sw.Write(ComboBox21.Text + ",")
            sw.Write(ComboBox22.Text + ",")
            sw.Write(ComboBox23.Text + ",")
            sw.Write(ComboBox24.Text + ",")
            sw.Write(ComboBox25.Text + ",")
            sw.Write(ComboBox26.Text + ",")
            sw.Write(ComboBox27.Text + ",")
            sw.Write(ComboBox28.Text + ",")
            sw.Write(ComboBox29.Text + ",")
            sw.Write(ComboBox30.Text + ",")


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message,
               "保存できませんでした。")
        Finally

            ' sw stays Nothing when the StreamWriter constructor throws, so the check skips
            ' closing a writer that was never opened. Close releases the file and Dispose repeats
            ' that.
            If Not sw Is Nothing Then
                sw.Close()
                sw.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Loads slot codes from the file named in ComboBox38 in dataIN22, reading only the first line.
    ''' Fields 0 to 29 go to slots 1 to 30, and the empty 31st field written after the last comma is
    ''' ignored.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim sr As System.IO.StreamReader = Nothing
        Dim filepath As String

        filepath = Path.GetFullPath(".\dataIN22\")


        '呼込
        If ComboBox38.Text = "" Then
            System.Windows.Forms.MessageBox.Show("ファイル名が選択されていません。")
            Return
        Else
            ' The name is used as typed or picked, without checking that the file exists. A
            ' missing file makes the StreamReader constructor throw into the Catch below.
            filepath = filepath & ComboBox38.Text
        End If

        Try
            sr = New System.IO.StreamReader(filepath, System.Text.Encoding.GetEncoding("shift_jis"))

            ' An empty file makes ReadLine return Nothing and Split throw. A line with fewer than
            ' 30 fields throws at the first missing index, after the earlier slots have already
            ' been overwritten. Both cases end in the message box below.
            Dim str1() As String = sr.ReadLine.Split(","c)
            '各行を確認する
            ComboBox1.Text = str1(0)
            ComboBox2.Text = str1(1)
            ComboBox3.Text = str1(2)
            ComboBox4.Text = str1(3)
            ComboBox5.Text = str1(4)
            ComboBox6.Text = str1(5)
            ComboBox7.Text = str1(6)
            ComboBox8.Text = str1(7)
            ComboBox9.Text = str1(8)
            ComboBox10.Text = str1(9)

            ComboBox11.Text = str1(10)
            ComboBox12.Text = str1(11)
            ComboBox13.Text = str1(12)
            ComboBox14.Text = str1(13)
            ComboBox15.Text = str1(14)
            ComboBox16.Text = str1(15)
            ComboBox17.Text = str1(16)
            ComboBox18.Text = str1(17)
            ComboBox19.Text = str1(18)
            ComboBox20.Text = str1(19)

            ComboBox21.Text = str1(20)
            ComboBox22.Text = str1(21)
            ComboBox23.Text = str1(22)
            ComboBox24.Text = str1(23)
            ComboBox25.Text = str1(24)
            ComboBox26.Text = str1(25)
            ComboBox27.Text = str1(26)
            ComboBox28.Text = str1(27)
            ComboBox29.Text = str1(28)
            ComboBox30.Text = str1(29)


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message,
               "呼込できませんでした。")
        Finally

            ' sr is Nothing when opening the file failed.
            If Not sr Is Nothing Then
                sr.Close()
                sr.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each mouse move over ComboBox37 creates dataIN22 if needed and refills both file lists with
    ''' the bare names of the files there, so the lists include files added since the last move.
    ''' </summary>
    Private Sub ComboBox37_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox37.MouseMove
        Dim filepath As String

        filepath = Path.GetFullPath(".\dataIN22\")

        '指定するフォルダが存在するか確認する
        If Not System.IO.Directory.Exists(filepath) Then
            'フォルダを作成する
            System.Windows.Forms.MessageBox.Show(
            "フォルダー[" + filepath + "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(filepath)
        End If

        ' Both lists are cleared before refilling; otherwise every mouse move would add the same
        ' names again.
        With ComboBox37
            .Items.Clear()
        End With

        With ComboBox38
            .Items.Clear()
        End With
        '今あるファイルを入れる

        Dim files As String() = System.IO.Directory.GetFiles(filepath)
        Dim file As String
        ' GetFiles lists only files directly inside the folder, not those in subfolders.
        For Each file In files
            ComboBox37.Items.Add(System.IO.Path.GetFileName(file))
        Next
        For Each file In files
            ComboBox38.Items.Add(System.IO.Path.GetFileName(file))
        Next

    End Sub

    ''' <summary>
    ''' Same refresh as ComboBox37_MouseMove, run when the mouse moves over the load-name list.
    ''' </summary>
    Private Sub ComboBox38_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox38.MouseMove
        Dim filepath As String

        filepath = Path.GetFullPath(".\dataIN22\")

        '指定するフォルダが存在するか確認する
        If Not System.IO.Directory.Exists(filepath) Then
            'フォルダを作成する
            System.Windows.Forms.MessageBox.Show(
            "フォルダー[" + filepath + "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(filepath)
        End If

        With ComboBox37
            .Items.Clear()
        End With

        With ComboBox38
            .Items.Clear()
        End With
        '今あるファイルを入れる

        Dim files As String() = System.IO.Directory.GetFiles(filepath)
        Dim file As String
        For Each file In files
            ComboBox37.Items.Add(System.IO.Path.GetFileName(file))
        Next
        For Each file In files
            ComboBox38.Items.Add(System.IO.Path.GetFileName(file))
        Next

    End Sub

    ''' <summary>
    ''' Fills slot boxes 1 to 30 and group boxes 31 to 36 with the same 14 codes. Clearing first
    ''' leaves only these codes in each list.
    ''' </summary>
    Private Sub Form25_Load(sender As Object, e As EventArgs) Handles MyBase.Load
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

        ' These are the codes kensaku recognises, with the B codes listed first. Any other text
        ' typed into a slot makes kensaku return empty strings.
        Dim ms() As String = {"B1", "B2", "B3", "B4", "B5", "B6", "B7", "A1", "A2", "A3", "A4", "A5", "A6", "A7"}

        ComboBox1.Items.AddRange(ms)
        ComboBox2.Items.AddRange(ms)
        ComboBox3.Items.AddRange(ms)
        ComboBox4.Items.AddRange(ms)
        ComboBox5.Items.AddRange(ms)
        ComboBox6.Items.AddRange(ms)
        ComboBox7.Items.AddRange(ms)
        ComboBox8.Items.AddRange(ms)
        ComboBox9.Items.AddRange(ms)
        ComboBox10.Items.AddRange(ms)
        ComboBox11.Items.AddRange(ms)
        ComboBox12.Items.AddRange(ms)
        ComboBox13.Items.AddRange(ms)
        ComboBox14.Items.AddRange(ms)
        ComboBox15.Items.AddRange(ms)
        ComboBox16.Items.AddRange(ms)
        ComboBox17.Items.AddRange(ms)
        ComboBox18.Items.AddRange(ms)
        ComboBox19.Items.AddRange(ms)
        ComboBox20.Items.AddRange(ms)
        ComboBox21.Items.AddRange(ms)
        ComboBox22.Items.AddRange(ms)
        ComboBox23.Items.AddRange(ms)
        ComboBox24.Items.AddRange(ms)
        ComboBox25.Items.AddRange(ms)
        ComboBox26.Items.AddRange(ms)
        ComboBox27.Items.AddRange(ms)
        ComboBox28.Items.AddRange(ms)
        ComboBox29.Items.AddRange(ms)
        ComboBox30.Items.AddRange(ms)
        ComboBox31.Items.AddRange(ms)
        ComboBox32.Items.AddRange(ms)
        ComboBox33.Items.AddRange(ms)
        ComboBox34.Items.AddRange(ms)
        ComboBox35.Items.AddRange(ms)
        ComboBox36.Items.AddRange(ms)


    End Sub
End Class
