''' <summary>
''' Problem generators for the types A1 to A7. Each insubunkai1N draws new coefficients and leaves
''' the problem in dai and its factorized answer in kota, in the markup that gyou2 and gyou23 draw.
''' Form15.kensaku and Form25.kensaku call them on the default instance; nothing shows this form.
''' </summary>
Public Class Form11
    Inherits Form

    Public dai As String '問題
    Public kota As String '解答

    ''' <summary>
    ''' A1 共通因数: 6x^+9x → 3x(2x+3), and x^+3x → x(x+3).
    ''' </summary>
    Sub insubunkai11()
        Dim k, a, b As Integer
        Do
            k = ransu(1, 9)
            a = ransu(1, 5)
            b = hizero(9)
        Loop Until kouyaku(a, b) = 1
        dai = narabe(k * a, "x^", k * b, "x")
        kota = narabe(k, "x") & kakko(a, "x", b, "")
    End Sub

    ''' <summary>
    ''' A2 x^+(a+b)x+ab: x^+5x+6 → (x+2)(x+3), x^-x-12 → (x+3)(x-4).
    ''' </summary>
    Sub insubunkai12()
        seki(1, "")
    End Sub

    ''' <summary>
    ''' A3 和の平方: x^+6x+9 → (x+3)^, also 4x^+12xy+9y^ → (2x+3y)^.
    ''' </summary>
    Sub insubunkai13()
        heihou(1)
    End Sub

    ''' <summary>
    ''' A4 差の平方: x^-8x+16 → (x-4)^.
    ''' </summary>
    Sub insubunkai14()
        heihou(-1)
    End Sub

    ''' <summary>
    ''' A5 平方の差: x^-25 → (x+5)(x-5), x^-25y^ → (x+5y)(x-5y), 25-x^ → (5+x)(5-x).
    ''' </summary>
    Sub insubunkai15()
        Dim a As Integer = ransu(1, 20)
        Dim y As String = erabu("", "y")
        If y = "" And ransu(0, 1) = 0 Then
            dai = narabe(a * a, "", -1, "x^")
            kota = kakko(a, "", 1, "x") & kakko(a, "", -1, "x")
        Else
            dai = narabe(1, "x^", -a * a, jijou(y))
            kota = kakko(1, "x", a, y) & kakko(1, "x", -a, y)
        End If
    End Sub

    ''' <summary>
    ''' A6 two letters: x^+5xy+6y^ → (x+2y)(x+3y).
    ''' </summary>
    Sub insubunkai16()
        seki(1, "y")
    End Sub

    ''' <summary>
    ''' A7 common factor, then A2: 2x^+10x+12 → 2(x+2)(x+3).
    ''' </summary>
    Sub insubunkai17()
        seki(ransu(2, 5), "")
    End Sub

    ''' <summary>
    ''' k(x+ay)(x+by) multiplied out, with y a letter or "" for none.
    ''' </summary>
    Private Sub seki(ByVal k As Integer, ByVal y As String)
        Dim a, b As Integer
        kumi(a, b)
        dai = narabe(k, "x^", k * (a + b), "x" & y, k * a * b, jijou(y))
        kota = If(k = 1, "", CStr(k)) & kakko(1, "x", a, y) & kakko(1, "x", b, y)
    End Sub

    ''' <summary>
    ''' (px+qy)^ with q of the sign fugou, p and q without a common factor, y a letter or none.
    ''' </summary>
    Private Sub heihou(ByVal fugou As Integer)
        Dim p, q As Integer
        Dim y As String = erabu("", "y")
        Do
            p = ransu(1, 4)
            q = ransu(1, 12)
        Loop Until kouyaku(p, q) = 1
        q = fugou * q
        dai = narabe(p * p, "x^", 2 * p * q, "x" & y, q * q, jijou(y))
        kota = kakko(p, "x", q, y) & "^"
    End Sub
End Class
