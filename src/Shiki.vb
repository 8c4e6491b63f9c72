''' <summary>
''' What the generators of Form11 and Form21 share: random coefficients, and terms written as a
''' person writes them in the markup that gyou2 and gyou23 draw.
''' </summary>
Module Shiki
    Private rnd As New Random

    ''' <summary>
    ''' Writes the terms, given as pairs of a coefficient and its letters: a term with 0 is left out,
    ''' a 1 in front of letters is not written, and each term after the first takes its sign.
    ''' narabe(1, "x^", -1, "x", -12, "") gives "x^-x-12".
    ''' </summary>
    Function narabe(ParamArray kou() As Object) As String
        Dim s As String = ""
        For i = 0 To kou.Length - 2 Step 2
            Dim k As Integer = kou(i)
            Dim moji As String = kou(i + 1)
            If k < 0 Then
                s = s & "-"
            ElseIf k > 0 And s <> "" Then
                s = s & "+"
            End If
            If k <> 0 Then
                If Math.Abs(k) <> 1 Or moji = "" Then s = s & Math.Abs(k)
                s = s & moji
            End If
        Next
        Return s
    End Function

    ''' <summary>
    ''' The same terms in brackets: kakko(1, "x", 3, "") gives "(x+3)".
    ''' </summary>
    Function kakko(ParamArray kou() As Object) As String
        Return "(" & narabe(kou) & ")"
    End Function

    ''' <summary>
    ''' The square of a letter, or nothing for no letter: the last term of (x+ay)(x+by) is aby^,
    ''' that of (x+a)(x+b) the number ab alone.
    ''' </summary>
    Function jijou(ByVal moji As String) As String
        Return If(moji = "", "", moji & "^")
    End Function

    ''' <summary>
    ''' 最大公約数 of the absolute values.
    ''' </summary>
    Function kouyaku(ByVal a As Integer, ByVal b As Integer) As Integer
        a = Math.Abs(a)
        b = Math.Abs(b)
        Do While b <> 0
            Dim t As Integer = a Mod b
            a = b
            b = t
        Loop
        Return a
    End Function

    ''' <summary>
    ''' A whole number from shita to ue.
    ''' </summary>
    Function ransu(ByVal shita As Integer, ByVal ue As Integer) As Integer
        Return rnd.Next(shita, ue + 1)
    End Function

    ''' <summary>
    ''' A whole number from -n to n other than 0.
    ''' </summary>
    Function hizero(ByVal n As Integer) As Integer
        Dim k As Integer = ransu(1, n)
        Return If(rnd.Next(2) = 0, k, -k)
    End Function

    ''' <summary>
    ''' One of the given letters.
    ''' </summary>
    Function erabu(ParamArray moji() As String) As String
        Return moji(rnd.Next(moji.Length))
    End Function

    ''' <summary>
    ''' The constants a and b of (x+a)(x+b): from -9 to 9, not 0, not equal (that is a square) and
    ''' not opposite (that leaves no middle term). The one of smaller absolute value comes first,
    ''' as in (x+2)(x+3) and (x+3)(x-4).
    ''' </summary>
    Sub kumi(ByRef a As Integer, ByRef b As Integer)
        Do
            a = hizero(9)
            b = hizero(9)
        Loop Until a <> b And a <> -b
        If Math.Abs(a) > Math.Abs(b) Then
            Dim t As Integer = a
            a = b
            b = t
        End If
    End Sub
End Module
