''' <summary>
''' Helpers of the tests: the slot boxes of a selection form, ink on a page, and the value of a
''' problem or answer in the sheets' markup.
''' </summary>
Module Tasuke
    Private ReadOnly shigoto As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private ReadOnly hitori As Threading.Thread = hajime()

    Private Function hajime() As Threading.Thread
        Dim t As New Threading.Thread(Sub()
                                          For Each a In shigoto.GetConsumingEnumerable()
                                              a()
                                          Next
                                      End Sub)
        t.IsBackground = True
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Runs a test's steps on the one thread that all the tests' windows live on, as the program
    ''' has one, and so one set of default instances; an exception comes back to the test.
    ''' </summary>
    Sub ui(ByVal steps As Action)
        Dim err As Exception = Nothing
        Using owari As New Threading.ManualResetEventSlim()
            shigoto.Add(Sub()
                            Try
                                steps()
                            Catch ex As Exception
                                err = ex
                            End Try
                            owari.Set()
                        End Sub)
            owari.Wait()
        End Using
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    Function waku(ByVal f As Form, ByVal i As Integer) As ComboBox
        Return CType(f.Controls.Find("ComboBox" & i, True)(0), ComboBox)
    End Function

    Function botan(ByVal f As Form, ByVal n As Integer) As Button
        Return CType(f.Controls.Find("Button" & n, True)(0), Button)
    End Function

    ''' <summary>Dark pixels of the page inside r.</summary>
    Function sumi(ByVal page As Bitmap, ByVal r As Rectangle) As Integer
        Dim n As Integer = 0
        For x = r.Left To r.Right - 1
            For y = r.Top To r.Bottom - 1
                If page.GetPixel(x, y).GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function

    ''' <summary>
    ''' The value of the markup s (digits, the letters x, y, a, b, brackets, + and -, ^ for a square
    ''' and ~ for a cube, products written side by side) for x, y, a, b = v(0) to v(3).
    ''' </summary>
    Function atai(ByVal s As String, ByVal v() As Long) As Long
        Dim toks = Regex.Matches(s, "\d+|[a-z()+\-^~]").Cast(Of Match)().Select(Function(m) m.Value).ToList()
        Dim i As Integer = 0
        Dim r As Long = shiki(toks, i, v)
        Assert.Equal(toks.Count, i)
        Return r
    End Function

    Private Function shiki(ByVal t As List(Of String), ByRef i As Integer, ByVal v() As Long) As Long
        Dim r As Long = 0
        Do
            Dim fugou As Long = 1
            If i < t.Count AndAlso (t(i) = "+" Or t(i) = "-") Then
                fugou = If(t(i) = "-", -1, 1)
                i += 1
            End If
            Dim seki As Long = 1
            Do While i < t.Count AndAlso t(i) <> "+" AndAlso t(i) <> "-" AndAlso t(i) <> ")"
                Dim a As Long
                If t(i) = "(" Then
                    i += 1
                    a = shiki(t, i, v)
                    Assert.Equal(")", t(i))
                ElseIf Char.IsDigit(t(i)(0)) Then
                    a = Long.Parse(t(i))
                Else
                    a = v("xyab".IndexOf(t(i)))
                End If
                i += 1
                If i < t.Count AndAlso t(i) = "^" Then
                    a = a * a
                    i += 1
                ElseIf i < t.Count AndAlso t(i) = "~" Then
                    a = a * a * a
                    i += 1
                End If
                seki *= a
            Loop
            r += fugou * seki
        Loop While i < t.Count AndAlso t(i) <> ")"
        Return r
    End Function
End Module
