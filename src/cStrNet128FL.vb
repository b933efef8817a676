''' <summary>
''' Builds Code 128 barcode strings in which the characters with codes 194 to 211 stand for the
''' symbol's special values. Each of the three functions trims its input and puts a start character
''' in front. It then walks the text, summing each symbol value times its position, and appends a
''' check character (start value plus that sum, modulo 103) and the stop character 211. The start
''' code picks one of two parsers: one reads characters singly until a 199 switches it to digit
''' pairs, the other reads digit pairs until a 200 or 201 switches it to single characters. The
''' functions share no state, and Asc and Chr rely on the code pages provider registered once by the
''' shared constructor.
''' </summary>
Public Class cStrNet128FL

    ' Asc and Chr go through the current ANSI code page, which .NET has only once the code
    ' pages provider is registered.
    Shared Sub New()
        ' A shared constructor runs once, before the first instance is created, so the provider is
        ' in place for every Cod128 call.
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
    End Sub

    'Code 128 A, encode le texte
    Function Cod128A(ByVal newValue As String) As String

        ' 203 and 204 are the Asc codes of the start characters for sets A and B; 205 for set C is
        ' written as a literal below. Each minus 100 gives the start value (103, 104, 105) that
        ' seeds the checksum.
        Const STARTA As Integer = 203
        Const STARTB As Integer = 204
        Dim strText As String
        ' i holds the Asc code of the start character as a String; it is converted back to a
        ' number for each comparison, for the checksum and for Chr.
        Dim Current, FullText, TextHT, i As String
        Dim intTextLen, Value, wVerif, intFinText As Integer
        Dim intTextDeb, wCtrl, wValue, Ctrl_Chiff As Integer
        Dim chdeb, chfin As String
        Dim mord As Integer
        Dim demNum As Integer

        ' The prefix decides which parser runs; under code page 1252 it reads as 203, so the set
        ' A/B branch below handles the text.
        strText = "Ë" & RTrim(LTrim(newValue))

        chdeb = Nothing
        chfin = Nothing
        Cod128A = ""
        'cherche la table d'encodage :
        i = Asc(Left(strText, 1))
        ' Sets A and B share this parser. Characters are taken one at a time into chdeb until a
        ' character with code 199 appears; that one and everything after it go into chfin, read as
        ' digit pairs. With no 199 the whole text lands in chdeb.
        If i = STARTA Or i = STARTB Then
            intTextLen = Len(strText)
            intTextDeb = 2
            wCtrl = 1
            chdeb = ""
            chfin = ""
            wValue = 0
            Ctrl_Chiff = 0 'bloque/débloque le contrôle de chiffre
            demNum = 0
            Do While intTextDeb <= intTextLen
                mord = Asc(Mid(strText, intTextDeb, 1))
                Current = Mid(strText, intTextDeb, 1)
                ' Code 199 is the switch into pairs; every other character counts as its code
                ' minus 32, so 'A' (65) counts 33.
                If mord <> 199 Then   'Condition modif 06/06/2006
                    ' Codes 194 to 202 stand for symbol values with no printable ASCII form. The
                    ' comparison is True, which as an integer is -1 with every bit set, so the And
                    ' keeps the first number: 194 becomes 32 and counts 0, 195 becomes 127 and
                    ' counts 95, and so on up to 202, which counts 102.
                    If mord = 194 Then mord = (32 And (Current = Chr(194)))
                    If mord = 196 Then mord = (128 And (Current = Chr(196)))
                    If mord = 195 Then mord = (127 And (Current = Chr(195)))
                    If mord = 197 Then mord = (129 And (Current = Chr(197)))
                    If mord = 198 Then mord = (130 And (Current = Chr(198)))
                    If mord = 200 Then mord = (132 And (Current = Chr(200)))
                    If mord = 201 Then mord = (133 And (Current = Chr(201)))
                    If mord = 202 Then mord = (134 And (Current = Chr(202)))
                    chdeb = chdeb + Current
                    ' wCtrl is the position weight, starting at 1 and carried across both loops,
                    ' so the second symbol counts twice its value, the third three times, and so
                    ' on.
                    wValue = wValue + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                Else  'si demande de gestion du cas spécifique (caractère Ç)
                    ' Ç itself becomes 131 and counts 99, the Code 128 value that switches to set
                    ' C; it is kept in chfin ahead of the pairs, and Exit Do hands the rest of the
                    ' text to the pair loop.
                    If mord = 199 Then mord = (131 And (Current = Chr(199)))
                    chfin = chfin & Current
                    ' Ctrl_Chiff collects the weighted sum of the chfin part and wValue that of
                    ' chdeb; the two output segments are built apart, but both sums feed the same
                    ' checksum.
                    Ctrl_Chiff = Ctrl_Chiff + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                    demNum = 1
                    Exit Do
                End If 'end condition
            Loop
            ' demNum is 1 only when a 199 stopped the first loop; every remaining character is
            ' then read here and never goes back to single-character mode.
            If demNum = 1 Then
                Do While intTextDeb <= intTextLen
                    ' Mid returns two characters, or one at the very end of the text. A pair
                    ' starting with a digit counts as its number: "12" adds 12 times its weight
                    ' and is written as Chr(44); 0 and 95 to 99 use the special characters 194 to
                    ' 199.
                    FullText = Mid(strText, intTextDeb, 2)
                    If IsNumeric(Left(FullText, 1)) Then
                        If FullText = 0 Then Current = Chr(194)
                        If FullText = 95 Then Current = Chr(195)
                        If FullText = 96 Then Current = Chr(196)
                        If FullText = 97 Then Current = Chr(197)
                        If FullText = 98 Then Current = Chr(198)
                        If FullText = 99 Then Current = Chr(199)
                        ' 1 to 94 map straight to code plus 32, so "33" becomes Chr(65), 'A'.
                        If (FullText >= 1 And FullText <= 94) Then Current = Chr(FullText + 32)
                        chfin = chfin & Current
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText)
                        wCtrl = wCtrl + 1
                        ' Pairs advance by two characters, while the weight still grows by one per
                        ' symbol.
                        intTextDeb = intTextDeb + 2
                    Else
                        ' A character that is not a digit stays single and counts its code minus
                        ' 32, with 202 remapped so that it counts 102.
                        FullText = Asc(Mid(strText, intTextDeb, 1))
                        Current = Mid(strText, intTextDeb, 1)
                        If FullText = 202 Then FullText = (134 And (Current = Chr(202)))
                        chfin = chfin & Current
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText - 32)
                        wCtrl = wCtrl + 1
                        intTextDeb = intTextDeb + 1
                    End If
                Loop
            End If 'end condition
        End If

        'sauve aussi la table d'encodage :
        If i = 205 Then
            ' Set C parser, the mirror of the one above. Digit pairs go first into chfin until a
            ' character with code 200 or 201 ends pair mode; that character and the rest go singly
            ' into chdeb.
            intTextLen = Len(strText)
            intTextDeb = 2
            chfin = ""
            wCtrl = 1
            Ctrl_Chiff = 0
            intFinText = 0
            chdeb = ""
            wValue = 0
            Do While intTextDeb <= intTextLen
                FullText = Mid(strText, intTextDeb, 2)
                If IsNumeric(Left(FullText, 1)) Then
                    If FullText = 0 Then Current = Chr(194)
                    If FullText = 95 Then Current = Chr(195)
                    If FullText = 96 Then Current = Chr(196)
                    If FullText = 97 Then Current = Chr(197)
                    If FullText = 98 Then Current = Chr(198)
                    If FullText = 99 Then Current = Chr(199)
                    If (FullText >= 1 And FullText <= 94) Then Current = Chr(FullText + 32)
                    chfin = chfin & Current
                    ' Val turns the pair into its number, so "07" counts 7.
                    Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 2
                Else
                    FullText = Asc(Mid(strText, intTextDeb, 1))
                    Current = Mid(strText, intTextDeb, 1)
                    ' 200 and 201 are not consumed here: the loop exits with intTextDeb still on
                    ' them, so the next loop reads them, remapped to 132 and 133, that is values
                    ' 100 and 101.
                    If (FullText <> 200) And (FullText <> 201) Then
                        If FullText = 202 Then FullText = (134 And (Current = Chr(202)))
                        chfin = chfin & Current
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText - 32)
                        wCtrl = wCtrl + 1
                        intTextDeb = intTextDeb + 1
                    Else
                        intFinText = 1
                        Exit Do
                    End If
                End If
            Loop
            ' intFinText is 1 only after such a switch; without one, chdeb stays empty.
            If intFinText = 1 Then
                Do While intTextDeb <= intTextLen
                    mord = Asc(Mid(strText, intTextDeb, 1))
                    Current = Mid(strText, intTextDeb, 1)
                    If mord = 194 Then mord = (32 And (Current = Chr(194)))
                    If mord = 196 Then mord = (128 And (Current = Chr(196)))
                    If mord = 195 Then mord = (127 And (Current = Chr(195)))
                    If mord = 197 Then mord = (129 And (Current = Chr(197)))
                    If mord = 198 Then mord = (130 And (Current = Chr(198)))
                    If mord = 200 Then mord = (132 And (Current = Chr(200)))
                    If mord = 201 Then mord = (133 And (Current = Chr(201)))
                    If mord = 202 Then mord = (134 And (Current = Chr(202)))
                    chdeb = chdeb + Current
                    wValue = wValue + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                Loop
            End If
        End If
        ' The start code minus 100 gives the start value, added unweighted to both weighted sums.
        ' i is a String here, so the subtraction goes through a numeric conversion before CInt.
        Value = CInt(i - 100 + Ctrl_Chiff + wValue)
        ' Mod 103 gives 0 to 102, mapped to a character the same way as the symbols: 0 to
        ' Chr(194), 1 to 94 to code plus 32, and 95 to 102 to Chr(195) through Chr(202).
        wVerif = Value Mod 103
        If wVerif = 0 Then TextHT = Chr(194)
        If wVerif = 95 Then TextHT = Chr(195)
        If wVerif = 96 Then TextHT = Chr(196)
        If wVerif = 97 Then TextHT = Chr(197)
        If wVerif = 98 Then TextHT = Chr(198)
        If wVerif = 99 Then TextHT = Chr(199)
        If wVerif = 100 Then TextHT = Chr(200)
        If wVerif = 101 Then TextHT = Chr(201)
        If wVerif = 102 Then TextHT = Chr(202)
        If wVerif = 103 Then TextHT = Chr(203)
        If wVerif = 104 Then TextHT = Chr(204)
        If wVerif = 105 Then TextHT = Chr(205)
        If wVerif >= 1 And wVerif <= 94 Then TextHT = Chr(wVerif + 32) 'autres caractères

        ' In this branch the single characters come before the switch, so chdeb goes first and the
        ' output keeps input order.
        If i = STARTA Or i = STARTB Then  'mise en forme complète du numéro de code
            Cod128A = Chr(CInt(i)) & chdeb & chfin & TextHT & Chr(211) 'STOP Character
        End If

        If i = 205 Then  'mise en forme complète du numéro de code
            ' In the set C branch the pairs were read first, so chfin leads and chdeb follows,
            ' again matching input order.
            Cod128A = Chr(CInt(i)) & chfin & chdeb & TextHT & Chr(211) 'STOP Character
        End If

    End Function

    'Code 128 B, encode le texte
    Function Cod128B(ByVal newValue As String) As String

        Const STARTA As Integer = 203
        Const STARTB As Integer = 204
        Dim strText As String
        Dim Current, FullText, TextHT, i As String
        Dim intTextLen, Value, wVerif, intFinText As Integer
        Dim intTextDeb, wCtrl, wValue, Ctrl_Chiff As Integer
        Dim chdeb, chfin As String
        Dim mord As Integer
        Dim demNum As Integer

        ' Same steps as Cod128A except for this prefix, which under code page 1252 reads as 204,
        ' giving a start value of 104. Example: "AB" sums 33*1 + 34*2 = 101; adding 104 gives 205,
        ' and 205 Mod 103 = 102, so the result is Chr(204) & "AB" & Chr(202) & Chr(211).
        strText = "Ì" & RTrim(LTrim(newValue))

        chdeb = Nothing
        chfin = Nothing
        Cod128B = ""
        'cherche la table d'encodage :
        i = Asc(Left(strText, 1))
        If i = STARTA Or i = STARTB Then
            intTextLen = Len(strText)
            intTextDeb = 2
            wCtrl = 1
            chdeb = ""
            chfin = ""
            wValue = 0
            Ctrl_Chiff = 0 'bloque/débloque le contrôle de chiffre
            demNum = 0
            Do While intTextDeb <= intTextLen
                mord = Asc(Mid(strText, intTextDeb, 1))
                Current = Mid(strText, intTextDeb, 1)
                ' A 199 ends single-character mode here too. "AÇ1234" sums A 33*1, Ç 99*2, pair
                ' 12*3 and pair 34*4, 403 in all; adding 104 gives 507, and 507 Mod 103 = 95 gives
                ' Chr(195) as the check character.
                If mord <> 199 Then   'Condition modif 06/06/2006
                    If mord = 194 Then mord = (32 And (Current = Chr(194)))
                    If mord = 196 Then mord = (128 And (Current = Chr(196)))
                    If mord = 195 Then mord = (127 And (Current = Chr(195)))
                    If mord = 197 Then mord = (129 And (Current = Chr(197)))
                    If mord = 198 Then mord = (130 And (Current = Chr(198)))
                    If mord = 200 Then mord = (132 And (Current = Chr(200)))
                    If mord = 201 Then mord = (133 And (Current = Chr(201)))
                    If mord = 202 Then mord = (134 And (Current = Chr(202)))
                    chdeb = chdeb + Current
                    wValue = wValue + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                Else  'si demande de gestion du cas spécifique (caractère Ç)
                    If mord = 199 Then mord = (131 And (Current = Chr(199)))
                    chfin = chfin & Current
                    Ctrl_Chiff = Ctrl_Chiff + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                    demNum = 1
                    Exit Do
                End If 'end condition
            Loop
            If demNum = 1 Then
                Do While intTextDeb <= intTextLen
                    FullText = Mid(strText, intTextDeb, 2)
                    If IsNumeric(Left(FullText, 1)) Then
                        If FullText = 0 Then Current = Chr(194)
                        If FullText = 95 Then Current = Chr(195)
                        If FullText = 96 Then Current = Chr(196)
                        If FullText = 97 Then Current = Chr(197)
                        If FullText = 98 Then Current = Chr(198)
                        If FullText = 99 Then Current = Chr(199)
                        If (FullText >= 1 And FullText <= 94) Then Current = Chr(FullText + 32)
                        chfin = chfin & Current
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText)
                        wCtrl = wCtrl + 1
                        intTextDeb = intTextDeb + 2
                    Else
                        FullText = Asc(Mid(strText, intTextDeb, 1))
                        Current = Mid(strText, intTextDeb, 1)
                        If FullText = 202 Then FullText = (134 And (Current = Chr(202)))
                        chfin = chfin & Current
                        ' FullText holds the code as a String, so the subtraction converts it to a
                        ' number before Val sees it.
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText - 32)
                        wCtrl = wCtrl + 1
                        intTextDeb = intTextDeb + 1
                    End If
                Loop
            End If 'end condition
        End If

        'sauve aussi la table d'encodage :
        If i = 205 Then
            intTextLen = Len(strText)
            intTextDeb = 2
            chfin = ""
            wCtrl = 1
            Ctrl_Chiff = 0
            intFinText = 0
            chdeb = ""
            wValue = 0
            Do While intTextDeb <= intTextLen
                FullText = Mid(strText, intTextDeb, 2)
                If IsNumeric(Left(FullText, 1)) Then
                    If FullText = 0 Then Current = Chr(194)
                    If FullText = 95 Then Current = Chr(195)
                    If FullText = 96 Then Current = Chr(196)
                    If FullText = 97 Then Current = Chr(197)
                    If FullText = 98 Then Current = Chr(198)
                    If FullText = 99 Then Current = Chr(199)
                    If (FullText >= 1 And FullText <= 94) Then Current = Chr(FullText + 32)
                    chfin = chfin & Current
                    Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 2
                Else
                    FullText = Asc(Mid(strText, intTextDeb, 1))
                    Current = Mid(strText, intTextDeb, 1)
                    If (FullText <> 200) And (FullText <> 201) Then
                        If FullText = 202 Then FullText = (134 And (Current = Chr(202)))
                        chfin = chfin & Current
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText - 32)
                        wCtrl = wCtrl + 1
                        intTextDeb = intTextDeb + 1
                    Else
                        intFinText = 1
                        Exit Do
                    End If
                End If
            Loop
            If intFinText = 1 Then
                Do While intTextDeb <= intTextLen
                    mord = Asc(Mid(strText, intTextDeb, 1))
                    Current = Mid(strText, intTextDeb, 1)
                    If mord = 194 Then mord = (32 And (Current = Chr(194)))
                    If mord = 196 Then mord = (128 And (Current = Chr(196)))
                    If mord = 195 Then mord = (127 And (Current = Chr(195)))
                    If mord = 197 Then mord = (129 And (Current = Chr(197)))
                    If mord = 198 Then mord = (130 And (Current = Chr(198)))
                    If mord = 200 Then mord = (132 And (Current = Chr(200)))
                    If mord = 201 Then mord = (133 And (Current = Chr(201)))
                    If mord = 202 Then mord = (134 And (Current = Chr(202)))
                    chdeb = chdeb + Current
                    wValue = wValue + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                Loop
            End If
        End If
        ' For empty input neither loop runs, so Value is just 104; 104 Mod 103 = 1 gives Chr(33),
        ' and the result is the start character, "!" and the stop character.
        Value = CInt(i - 100 + Ctrl_Chiff + wValue)
        wVerif = Value Mod 103
        If wVerif = 0 Then TextHT = Chr(194)
        If wVerif = 95 Then TextHT = Chr(195)
        If wVerif = 96 Then TextHT = Chr(196)
        If wVerif = 97 Then TextHT = Chr(197)
        If wVerif = 98 Then TextHT = Chr(198)
        If wVerif = 99 Then TextHT = Chr(199)
        If wVerif = 100 Then TextHT = Chr(200)
        If wVerif = 101 Then TextHT = Chr(201)
        If wVerif = 102 Then TextHT = Chr(202)
        If wVerif = 103 Then TextHT = Chr(203)
        If wVerif = 104 Then TextHT = Chr(204)
        If wVerif = 105 Then TextHT = Chr(205)
        If wVerif >= 1 And wVerif <= 94 Then TextHT = Chr(wVerif + 32)

        If i = STARTA Or i = STARTB Then  'mise en forme complète du numéro de code
            Cod128B = Chr(CInt(i)) & chdeb & chfin & TextHT & Chr(211) 'STOP Character
        End If

        ' Runs only when the prefix reads as 205, the same condition the set C parser above
        ' requires.
        If i = 205 Then  'mise en forme complète du numéro de code
            Cod128B = Chr(CInt(i)) & chfin & chdeb & TextHT & Chr(211) 'STOP Character
        End If

    End Function

    'Code 128 C, utilisé pour encoder des chiffres
    Function Cod128C(ByVal newValue As String) As String

        Const STARTA As Integer = 203
        Const STARTB As Integer = 204
        Dim strText, expand As String
        Dim Current, FullText, TextHT, i As String
        Dim intTextLen, Value, wVerif, intFinText As Integer
        Dim intTextDeb, wCtrl, wValue, Ctrl_Chiff As Integer
        Dim chdeb, chfin As String
        Dim mord As Integer
        Dim demNum As Integer

        ' The input is trimmed before the length check, so surrounding spaces do not count toward
        ' the odd/even test.
        expand = RTrim(LTrim(newValue))
        ' The trimmed value, if of odd length, gets a leading "0" so the digits split evenly into
        ' pairs. "123" becomes "0123" and is read as 01 and 23, not as 12 and a lone 3.
        If Len(expand) Mod 2 = 1 Then expand = "0" & expand
        ' This prefix reads as 205 under code page 1252, which selects the pair-first parser and a
        ' start value of 105.
        strText = "Í" & expand

        chdeb = Nothing
        chfin = Nothing
        Cod128C = ""
        'cherche la table d'encodage :
        i = Asc(Left(strText, 1))
        ' Taken only for a start code of 203 or 204, so with a prefix reading 205 this branch is
        ' skipped.
        If i = STARTA Or i = STARTB Then
            intTextLen = Len(strText)
            intTextDeb = 2
            wCtrl = 1
            chdeb = ""
            chfin = ""
            wValue = 0
            Ctrl_Chiff = 0 'bloque/débloque le contrôle de chiffre
            demNum = 0
            Do While intTextDeb <= intTextLen
                mord = Asc(Mid(strText, intTextDeb, 1))
                Current = Mid(strText, intTextDeb, 1)
                If mord <> 199 Then   'Condition modif 06/06/2006
                    If mord = 194 Then mord = (32 And (Current = Chr(194)))
                    If mord = 196 Then mord = (128 And (Current = Chr(196)))
                    If mord = 195 Then mord = (127 And (Current = Chr(195)))
                    If mord = 197 Then mord = (129 And (Current = Chr(197)))
                    If mord = 198 Then mord = (130 And (Current = Chr(198)))
                    If mord = 200 Then mord = (132 And (Current = Chr(200)))
                    If mord = 201 Then mord = (133 And (Current = Chr(201)))
                    If mord = 202 Then mord = (134 And (Current = Chr(202)))
                    chdeb = chdeb + Current
                    wValue = wValue + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                Else  'si demande de gestion du cas spécifique (caractère Ç)
                    If mord = 199 Then mord = (131 And (Current = Chr(199)))
                    chfin = chfin & Current
                    Ctrl_Chiff = Ctrl_Chiff + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                    demNum = 1
                    Exit Do
                End If 'end condition
            Loop
            If demNum = 1 Then
                Do While intTextDeb <= intTextLen
                    FullText = Mid(strText, intTextDeb, 2)
                    If IsNumeric(Left(FullText, 1)) Then
                        If FullText = 0 Then Current = Chr(194)
                        If FullText = 95 Then Current = Chr(195)
                        If FullText = 96 Then Current = Chr(196)
                        If FullText = 97 Then Current = Chr(197)
                        If FullText = 98 Then Current = Chr(198)
                        If FullText = 99 Then Current = Chr(199)
                        If (FullText >= 1 And FullText <= 94) Then Current = Chr(FullText + 32)
                        chfin = chfin & Current
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText)
                        wCtrl = wCtrl + 1
                        intTextDeb = intTextDeb + 2
                    Else
                        FullText = Asc(Mid(strText, intTextDeb, 1))
                        Current = Mid(strText, intTextDeb, 1)
                        If FullText = 202 Then FullText = (134 And (Current = Chr(202)))
                        chfin = chfin & Current
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText - 32)
                        wCtrl = wCtrl + 1
                        intTextDeb = intTextDeb + 1
                    End If
                Loop
            End If 'end condition
        End If

        'sauve aussi la table d'encodage :
        If i = 205 Then
            intTextLen = Len(strText)
            intTextDeb = 2
            chfin = ""
            wCtrl = 1
            Ctrl_Chiff = 0
            intFinText = 0
            chdeb = ""
            wValue = 0
            ' Example: "1234" gives pairs 12 and 34, written as Chr(44) and Chr(66), for a sum of
            ' 12*1 + 34*2 = 80.
            Do While intTextDeb <= intTextLen
                FullText = Mid(strText, intTextDeb, 2)
                If IsNumeric(Left(FullText, 1)) Then
                    If FullText = 0 Then Current = Chr(194)
                    If FullText = 95 Then Current = Chr(195)
                    If FullText = 96 Then Current = Chr(196)
                    If FullText = 97 Then Current = Chr(197)
                    If FullText = 98 Then Current = Chr(198)
                    If FullText = 99 Then Current = Chr(199)
                    If (FullText >= 1 And FullText <= 94) Then Current = Chr(FullText + 32)
                    chfin = chfin & Current
                    Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 2
                Else
                    FullText = Asc(Mid(strText, intTextDeb, 1))
                    Current = Mid(strText, intTextDeb, 1)
                    ' Letters are read singly after the digits only once a 200 or 201 appears; any
                    ' other non-digit is taken here as one symbol, and pair mode goes on.
                    If (FullText <> 200) And (FullText <> 201) Then
                        If FullText = 202 Then FullText = (134 And (Current = Chr(202)))
                        chfin = chfin & Current
                        Ctrl_Chiff = Ctrl_Chiff + wCtrl * Val(FullText - 32)
                        wCtrl = wCtrl + 1
                        intTextDeb = intTextDeb + 1
                    Else
                        intFinText = 1
                        Exit Do
                    End If
                End If
            Loop
            If intFinText = 1 Then
                Do While intTextDeb <= intTextLen
                    mord = Asc(Mid(strText, intTextDeb, 1))
                    Current = Mid(strText, intTextDeb, 1)
                    If mord = 194 Then mord = (32 And (Current = Chr(194)))
                    If mord = 196 Then mord = (128 And (Current = Chr(196)))
                    If mord = 195 Then mord = (127 And (Current = Chr(195)))
                    If mord = 197 Then mord = (129 And (Current = Chr(197)))
                    If mord = 198 Then mord = (130 And (Current = Chr(198)))
                    If mord = 200 Then mord = (132 And (Current = Chr(200)))
                    If mord = 201 Then mord = (133 And (Current = Chr(201)))
                    If mord = 202 Then mord = (134 And (Current = Chr(202)))
                    chdeb = chdeb + Current
                    wValue = wValue + wCtrl * (mord - 32)
                    wCtrl = wCtrl + 1
                    intTextDeb = intTextDeb + 1
                Loop
            End If
        End If
        ' Continuing "1234": 105 + 80 = 185, and 185 Mod 103 = 82, so the check character is
        ' Chr(114). "123", padded to "0123", sums 1 + 23*2 = 47, giving 152 Mod 103 = 49 and
        ' Chr(81).
        Value = CInt(i - 100 + Ctrl_Chiff + wValue)
        wVerif = Value Mod 103
        If wVerif = 0 Then TextHT = Chr(194)
        If wVerif = 95 Then TextHT = Chr(195)
        If wVerif = 96 Then TextHT = Chr(196)
        If wVerif = 97 Then TextHT = Chr(197)
        If wVerif = 98 Then TextHT = Chr(198)
        If wVerif = 99 Then TextHT = Chr(199)
        If wVerif = 100 Then TextHT = Chr(200)
        If wVerif = 101 Then TextHT = Chr(201)
        If wVerif = 102 Then TextHT = Chr(202)
        If wVerif = 103 Then TextHT = Chr(203)
        If wVerif = 104 Then TextHT = Chr(204)
        If wVerif = 105 Then TextHT = Chr(205)
        If wVerif >= 1 And wVerif <= 94 Then TextHT = Chr(wVerif + 32)

        If i = STARTA Or i = STARTB Then  'mise en forme complète du numéro de code
            Cod128C = Chr(CInt(i)) & chdeb & chfin & TextHT & Chr(211) 'STOP Character
        End If

        If i = 205 Then  'mise en forme complète du numéro de code
            ' Result for "1234": Chr(205) & Chr(44) & Chr(66) & Chr(114) & Chr(211).
            Cod128C = Chr(CInt(i)) & chfin & chdeb & TextHT & Chr(211) 'STOP Character
        End If

    End Function

End Class
