''' <summary>
''' Problem generators for the types B1 to B7, called by Form25.kensaku on the default instance
''' like Form11: each insubunkai2N leaves a new problem in dai and its answer in kota.
''' </summary>
Public Class Form21
    Inherits Form

    Public dai As String '問題
    Public kota As String '解答

    ''' <summary>
    ''' B1 leading coefficient not 1: 2x^+7x+3 → (x+3)(2x+1).
    ''' </summary>
    Sub insubunkai21()
        tasuki("")
    End Sub

    ''' <summary>
    ''' B2 difference of squares with coefficients: 4x^-9y^ → (2x+3y)(2x-3y), 4x^-9 → (2x+3)(2x-3).
    ''' </summary>
    Sub insubunkai22()
        Dim a, b As Integer
        Dim y As String = erabu("", "y")
        Do
            a = ransu(2, 9)
            b = ransu(1, 9)
        Loop Until kouyaku(a, b) = 1
        dai = narabe(a * a, "x^", -b * b, jijou(y))
        kota = kakko(a, "x", b, y) & kakko(a, "x", -b, y)
    End Sub

    ''' <summary>
    ''' B3 sum of cubes: x~+8 → (x+2)(x^-2x+4).
    ''' </summary>
    Sub insubunkai23()
        rippou(1)
    End Sub

    ''' <summary>
    ''' B4 difference of cubes: x~-27 → (x-3)(x^+3x+9).
    ''' </summary>
    Sub insubunkai24()
        rippou(-1)
    End Sub

    ''' <summary>
    ''' B5 a bracket as one letter: (x+y)^+5(x+y)+6 → (x+y+2)(x+y+3).
    ''' </summary>
    Sub insubunkai25()
        Dim a, b As Integer
        Dim c As Integer = hizero(2)
        Dim m As String = kakko(1, "x", c, "y")
        kumi(a, b)
        dai = narabe(1, m & "^", a + b, m, a * b, "")
        kota = kakko(1, "x", c, "y", a, "") & kakko(1, "x", c, "y", b, "")
    End Sub

    ''' <summary>
    ''' B6 grouping: x^+xy+3x+3y → (x+y)(x+3).
    ''' </summary>
    Sub insubunkai26()
        Dim a As Integer = hizero(9)
        Dim b As Integer = hizero(5)
        dai = narabe(1, "x^", b, "xy", a, "x", a * b, "y")
        kota = kakko(1, "x", b, "y") & kakko(1, "x", a, "")
    End Sub

    ''' <summary>
    ''' B7 two letters, leading coefficients not 1: 2x^+5xy+3y^ → (x+y)(2x+3y).
    ''' </summary>
    Sub insubunkai27()
        tasuki("y")
    End Sub

    ''' <summary>
    ''' (px+qy)(rx+sy) multiplied out, by たすき掛け in reverse: pr is at least 2, neither factor has
    ''' a common factor of its own, the middle term is not 0 and the two factors differ.
    ''' </summary>
    Private Sub tasuki(ByVal y As String)
        Dim p, q, r, s As Integer
        Do
            p = ransu(1, 3)
            r = ransu(2, 5)
            q = hizero(9)
            s = hizero(9)
        Loop Until p <= r And kouyaku(p, q) = 1 And kouyaku(r, s) = 1 And p * s + q * r <> 0 And Not (p = r And q = s)
        dai = narabe(p * r, "x^", p * s + q * r, "x" & y, q * s, jijou(y))
        kota = kakko(p, "x", q, y) & kakko(r, "x", s, y)
    End Sub

    ''' <summary>
    ''' (px+q)(p^x^-pqx+q^) with q of the sign fugou, in one of four letters. p*q stays at most 9 so
    ''' that the answer fits its column of the answer sheet.
    ''' </summary>
    Private Sub rippou(ByVal fugou As Integer)
        Dim p, q As Integer
        Dim x As String = erabu("x", "y", "a", "b")
        Do
            p = ransu(1, 3)
            q = ransu(1, 9)
        Loop Until kouyaku(p, q) = 1 And p * q <= 9
        q = fugou * q
        dai = narabe(p * p * p, x & "~", q * q * q, "")
        kota = kakko(p, x, q, "") & kakko(p * p, x & "^", -p * q, x, q * q, "")
    End Sub
End Class
