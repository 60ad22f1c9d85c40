' Converts integers between letter numerals (A=1 … Z=26, AA=27) and between decimal, binary,
' hexadecimal and octal digit strings. ToNumeral and ToString treat letters as bijective base-26
' digits with no zero digit, so ToString depends on the private helpers ModC and IntC to borrow
' when a remainder comes out zero. The radix converters build strings either by repeated division
' or from fixed digit-to-bit tables. OctToHex and HexToOct both go through binary. No state is
' kept between calls, and the methods that produce binary, hex or octal strings strip leading
' zeros, so a zero value comes back as an empty string unless DecToBin is given a padding length.
#Region " Numeral "
Public Class Numeral
    ''' <summary>
    ''' Reads S as bijective base-26 after lowercasing, taking each character's code minus 96 as its
    ''' digit (a=1, z=26) and weighting it by 26 to the power of the number of characters after it;
    ''' for "AB" that is 1*26 + 2 = 28, and an empty string gives 0. Only letters land in the 1..26
    ''' digit range.
    ''' </summary>
    Function ToNumeral(ByVal S As String) As Long
        Dim N As Long
        Dim L As Long

        For L = 1 To Len(S)
            ' 26 ^ n is a Double, so each term is computed in floating point and the running sum
            ' is converted back to Long on assignment.
            N = N + (Asc(LCase(Mid(S, L, 1))) - 96) * 26 ^ (Len(S) - L)
        Next L

        ToNumeral = N

    End Function

    ''' <summary>
    ''' Letter form of N through ToText, e.g. 28 gives "AB"; zero or a negative value gives "0".
    ''' </summary>
    Function ToString(ByVal N As Long) As String
        ToString = ToText(N)
    End Function

    ''' <summary>
    ''' Peels off the last letter first: ModC gives the last digit in 1..26, and IntC gives the
    ''' value of the remaining prefix, which is converted recursively and prepended. For 52, ModC
    ''' gives 26 ("Z") and IntC gives 1 ("A"), so the result is "AZ", matching 1*26 + 26.
    ''' </summary>
    Private Function ToText(ByVal N As Long) As String
        Dim M As Long

        If N > 0 Then
            M = ModC(N, 26)
            ToText = UCase(Chr(M + 96))
            M = IntC(N, 26)
            ' A zero prefix ends the recursion, so 26 yields just "Z" with no leading letter.
            If M <> 0 Then ToText = ToText(M) + ToText
        Else
            ' Values of 0 or below have no letter form and come back as the literal "0".
            ToText = "0"
        End If

    End Function

    ''' <summary>
    ''' Remainder shifted into 1..B instead of 0..B-1, because bijective digits have no zero: 52 Mod
    ''' 26 is 0 and is returned as 26.
    ''' </summary>
    Private Function ModC(ByVal A As Long, ByVal B As Long)
        ModC = A Mod B
        If ModC = 0 Then ModC = B
    End Function

    ''' <summary>
    ''' Quotient paired with ModC, computed in floating point: when B divides A exactly, the last
    ''' digit has taken a full B, so one is borrowed from the quotient (52/26 = 2 becomes 1), while
    ''' 28/26 ≈ 1.08 simply truncates to 1.
    ''' </summary>
    Private Function IntC(ByVal A As Long, ByVal B As Long)
        Dim Q As Double
        Q = A / B
        IntC = IIf(Int(Q) = Q, Int(Q - 1), Int(Q))
    End Function

#Region " DecBinHexOct "

    ''' <summary>
    ''' Prepends the remainder of each halving, so 6 yields remainders 0, 1, 1 and the string "110";
    ''' zero or a negative value skips the loop and returns an empty string.
    ''' </summary>
    Function DecToBin(ByVal Dec As Long) As String
        Dim Bin As String

        Bin = ""
        Do While Dec > 0
            Bin = CStr(Dec Mod 2) + Bin
            Dec = Dec \ 2
        Loop

        DecToBin = Bin
    End Function

    ''' <summary>
    ''' Left-pads with zeros and then keeps the rightmost Length characters, so (6, 5) gives "00110"
    ''' while (6, 2) drops the high bit and gives "10"; a Length of zero or less returns the
    ''' unpadded form.
    ''' </summary>
    Function DecToBin(ByVal Dec As Long, ByVal Length As Integer) As String
        Dim Bin As String

        Bin = DecToBin(Dec)
        If Length > 0 Then
            Bin = StrDup(Length, "0") + Bin
            Bin = Right(Bin, Length)
        End If

        DecToBin = Bin
    End Function

    Function BinToDec(ByVal Bin As String) As Long
        Dim Dec As Long
        Dim I As Long
        For I = 1 To Len(Bin)
            ' Horner's rule: "101" gives ((0*2+1)*2+0)*2+1 = 5. Each character goes through Val,
            ' which yields 0 for a non-numeric character.
            Dec = Dec * 2 + Val(Mid(Bin, I, 1))
        Next I
        BinToDec = Dec
    End Function

    Function HexToBin(ByVal Hex As String) As String
        Dim Bin As String
        Bin = ""
        ' Upper-casing lets a to f match the table; characters outside 0-9 and A-F match no case
        ' and are dropped.
        Hex = UCase(Hex)
        Dim I As Long
        For I = 1 To Len(Hex)
            Select Case Mid(Hex, I, 1)
                Case "0"
                    Bin = Bin + "0000"
                Case "1"
                    Bin = Bin + "0001"
                Case "2"
                    Bin = Bin + "0010"
                Case "3"
                    Bin = Bin + "0011"
                Case "4"
                    Bin = Bin + "0100"
                Case "5"
                    Bin = Bin + "0101"
                Case "6"
                    Bin = Bin + "0110"
                Case "7"
                    Bin = Bin + "0111"
                Case "8"
                    Bin = Bin + "1000"
                Case "9"
                    Bin = Bin + "1001"
                Case "A"
                    Bin = Bin + "1010"
                Case "B"
                    Bin = Bin + "1011"
                Case "C"
                    Bin = Bin + "1100"
                Case "D"
                    Bin = Bin + "1101"
                Case "E"
                    Bin = Bin + "1110"
                Case "F"
                    Bin = Bin + "1111"
            End Select
        Next I
        ' Strips leading zeros, so "0A" expands to "00001010" and ends as "1010", and an all-zero
        ' input ends as an empty string.
        While Left(Bin, 1) = "0"
            Bin = Right(Bin, Len(Bin) - 1)
        End While
        HexToBin = Bin
    End Function

    Function BinToHex(ByVal Bin As String) As String
        Dim Hex As String
        Hex = ""
        ' Left-pads to a multiple of four so every slice is a whole nibble aligned from the right:
        ' "10110" becomes "00010110", read as "1" then "6".
        If Len(Bin) Mod 4 <> 0 Then Bin = StrDup(4 - Len(Bin) Mod 4, "0") + Bin
        Dim I As Long
        For I = 1 To Len(Bin) Step 4
            ' A slice holding anything other than 0 and 1 matches no case and adds nothing to the
            ' result.
            Select Case Mid(Bin, I, 4)
                Case "0000"
                    Hex = Hex + "0"
                Case "0001"
                    Hex = Hex + "1"
                Case "0010"
                    Hex = Hex + "2"
                Case "0011"
                    Hex = Hex + "3"
                Case "0100"
                    Hex = Hex + "4"
                Case "0101"
                    Hex = Hex + "5"
                Case "0110"
                    Hex = Hex + "6"
                Case "0111"
                    Hex = Hex + "7"
                Case "1000"
                    Hex = Hex + "8"
                Case "1001"
                    Hex = Hex + "9"
                Case "1010"
                    Hex = Hex + "A"
                Case "1011"
                    Hex = Hex + "B"
                Case "1100"
                    Hex = Hex + "C"
                Case "1101"
                    Hex = Hex + "D"
                Case "1110"
                    Hex = Hex + "E"
                Case "1111"
                    Hex = Hex + "F"
            End Select
        Next I

        While Left(Hex, 1) = "0"
            Hex = Right(Hex, Len(Hex) - 1)
        End While

        BinToHex = Hex
    End Function

    Function HexToDec(ByVal Hex As String) As Long
        Dim Dec As Long
        Hex = UCase(Hex)
        Dim I As Long
        For I = 1 To Len(Hex)
            Select Case Mid(Hex, Len(Hex) - I + 1, 1)
                Case "0"
                    Dec = Dec + 16 ^ (I - 1) * 0
                Case "1"
                    Dec = Dec + 16 ^ (I - 1) * 1
                Case "2"
                    Dec = Dec + 16 ^ (I - 1) * 2
                Case "3"
                    Dec = Dec + 16 ^ (I - 1) * 3
                Case "4"
                    Dec = Dec + 16 ^ (I - 1) * 4
                Case "5"
                    Dec = Dec + 16 ^ (I - 1) * 5
                Case "6"
                    Dec = Dec + 16 ^ (I - 1) * 6
                Case "7"
                    Dec = Dec + 16 ^ (I - 1) * 7
                Case "8"
                    Dec = Dec + 16 ^ (I - 1) * 8
                Case "9"
                    Dec = Dec + 16 ^ (I - 1) * 9
                Case "A"
                    Dec = Dec + 16 ^ (I - 1) * 10
                Case "B"
                    Dec = Dec + 16 ^ (I - 1) * 11
                Case "C"
                    Dec = Dec + 16 ^ (I - 1) * 12
                Case "D"
                    Dec = Dec + 16 ^ (I - 1) * 13
                Case "E"
                    Dec = Dec + 16 ^ (I - 1) * 14
                Case "F"
                    Dec = Dec + 16 ^ (I - 1) * 15
            End Select
        Next I
        HexToDec = Dec
    End Function

    Function DecToHex(ByVal Dec As Long) As String
        Dim Hex As String
        Dim S As String
        Hex = ""
        Do While Dec > 0
            ' The remainder is formatted as decimal text first, and the two-character results 10
            ' to 15 are swapped for letters; 255 gives remainder 15 twice, so the result is "FF".
            S = CStr(Dec Mod 16)
            Select Case S
                Case "10"
                    S = "A"
                Case "11"
                    S = "B"
                Case "12"
                    S = "C"
                Case "13"
                    S = "D"
                Case "14"
                    S = "E"
                Case "15"
                    S = "F"
            End Select
            Hex = S + Hex
            Dec = Dec \ 16
        Loop
        DecToHex = Hex
    End Function

    Function DecToOct(ByVal Dec As Long) As String
        Dim Oct As String
        Oct = ""
        Do While Dec > 0
            ' Same repeated-division scheme as DecToBin in base 8: 8 gives remainders 0 then 1, so
            ' the result is "10".
            Oct = CStr(Dec Mod 8) + Oct
            Dec = Dec \ 8
        Loop
        DecToOct = Oct
    End Function

    Function OctToDec(ByVal Oct As String) As String
        Dim Dec As Long
        Dim I As Long
        For I = 1 To Len(Oct)
            ' Evaluates the digits right to left with weight 8^(I-1), as HexToDec does, but
            ' returns the value as decimal text: "17" gives 7 + 8 = "15". Characters outside 0-7
            ' add nothing but still take up a position.
            Select Case Mid(Oct, Len(Oct) - I + 1, 1)
                Case "0"
                    Dec = Dec + 8 ^ (I - 1) * 0
                Case "1"
                    Dec = Dec + 8 ^ (I - 1) * 1
                Case "2"
                    Dec = Dec + 8 ^ (I - 1) * 2
                Case "3"
                    Dec = Dec + 8 ^ (I - 1) * 3
                Case "4"
                    Dec = Dec + 8 ^ (I - 1) * 4
                Case "5"
                    Dec = Dec + 8 ^ (I - 1) * 5
                Case "6"
                    Dec = Dec + 8 ^ (I - 1) * 6
                Case "7"
                    Dec = Dec + 8 ^ (I - 1) * 7
            End Select
        Next I
        OctToDec = Dec
    End Function

    Function BinToOct(ByVal Bin As String) As String
        Dim Oct As String
        Oct = ""
        ' Pads to a multiple of three so each three-bit group maps to one octal digit: "1101"
        ' becomes "001101", read as "1" and "5", giving "15".
        If Len(Bin) Mod 3 <> 0 Then Bin = StrDup(3 - Len(Bin) Mod 3, "0") + Bin
        Dim I As Long
        For I = 1 To Len(Bin) Step 3
            Select Case Mid(Bin, I, 3)
                Case "000"
                    Oct = Oct + "0"
                Case "001"
                    Oct = Oct + "1"
                Case "010"
                    Oct = Oct + "2"
                Case "011"
                    Oct = Oct + "3"
                Case "100"
                    Oct = Oct + "4"
                Case "101"
                    Oct = Oct + "5"
                Case "110"
                    Oct = Oct + "6"
                Case "111"
                    Oct = Oct + "7"
            End Select
        Next I
        While Left(Oct, 1) = "0"
            Oct = Right(Oct, Len(Oct) - 1)
        End While
        BinToOct = Oct
    End Function

    Function OctToBin(ByVal Oct As String) As String
        Dim Bin As String
        Bin = ""
        Dim I As Long
        For I = 1 To Len(Oct)
            ' Each octal digit becomes exactly three bits; after leading zeros are stripped, "17"
            ' gives "1111".
            Select Case Mid(Oct, I, 1)
                Case "0"
                    Bin = Bin + "000"
                Case "1"
                    Bin = Bin + "001"
                Case "2"
                    Bin = Bin + "010"
                Case "3"
                    Bin = Bin + "011"
                Case "4"
                    Bin = Bin + "100"
                Case "5"
                    Bin = Bin + "101"
                Case "6"
                    Bin = Bin + "110"
                Case "7"
                    Bin = Bin + "111"
            End Select
        Next I

        While Left(Bin, 1) = "0"
            Bin = Right(Bin, Len(Bin) - 1)
        End While
        OctToBin = Bin
    End Function

    Function OctToHex(ByVal Oct As String) As String
        Dim Bin As String
        ' Through binary: "17" becomes "1111" and then "F".
        Bin = OctToBin(Oct)
        OctToHex = BinToHex(Bin)
    End Function

    Function HexToOct(ByVal Hex As String) As String
        ' HexToBin upper-cases as well. As an example, "FF" becomes "11111111", which is padded to
        ' nine bits and read as "377".
        Hex = UCase(Hex)
        Dim Bin As String
        Bin = HexToBin(Hex)
        HexToOct = BinToOct(Bin)
    End Function

#End Region

End Class

#End Region
