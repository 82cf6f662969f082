' Converts numbers between binary, decimal and hexadecimal text through shared functions; decimal
' results come back as Decimal values or digit strings. Conversions to decimal add each digit
' times a power of the base, walking the string from its rightmost character. Conversions from
' decimal collect digits least significant first and then reverse the string. Binary and hex
' convert directly through four-bit groups, using private lookup functions that map between digit
' characters, integers and four-bit strings. Each public converter checks its input, rethrows any
' failure as a plain Exception carrying only the message, and writes a trace to the console when
' the shared Debug flag is set.
Imports System.Math
Imports System.Text.RegularExpressions

Public Class NumberSystem

    ''' <summary>
    ''' Shared by every converter and every caller. When True, each conversion writes a heading and
    ''' one padded trace line per step to the console. It starts False, so nothing is printed by
    ''' default.
    ''' </summary>
    Public Shared Debug As Boolean = False

    ''' <summary>
    ''' Reads the binary string from the right. Step i takes the character i places from the right
    ''' end and adds its value times 2 to the power i. For "110" the steps add 0, 2 and 4, giving 6.
    ''' </summary>
    Public Shared Function BinToDecConverter(ByVal bin As String) As Decimal
        Try
            ' A null argument fails here at ToCharArray rather than at the empty check, and the
            ' caller still gets a plain Exception.
            Dim StringChars() = bin.ToCharArray
            Dim length As Int16 = StringChars.Length

            If length <= 0 Then
                Throw New ArgumentException("Input data string cannot be empty.")
            End If

            ' Has one slot more than the input; only the first length slots are written, each
            ' holding the character that step reads.
            Dim numchars(length) As Char
            Dim output As Decimal = 0

            If Debug = True Then Console.WriteLine("Binary to decimal conversion: ")

            For i As Integer = 0 To length - 1
                ' Position i is checked from the left while the value below comes from the
                ' mirrored position. Over the whole loop, each character is checked once.
                If Regex.IsMatch(StringChars(i).ToString, "^[0-9]+$") = False Or _
                    Regex.IsMatch(StringChars(i).ToString, "[a-zA-Z]+") = True Then

                    Throw New ArgumentException("Regex evaluation failed due to non numeric data.")
                End If


                ' Only "0" and "1" pass, so a digit such as "2" is rejected here.
                If StringChars(i) <> "0" And StringChars(i) <> "1" Then
                    Throw New ArgumentException("Data in not correct binary format of 0-1")
                End If

                numchars(i) = StringChars(length - (i + 1))
                ' CDec of the BigInteger power throws OverflowException once 2 to the power i
                ' exceeds Decimal's range, which ends the conversion for very long inputs.
                output += CInt(numchars(i).ToString) * CDec(Numerics.BigInteger.Pow(2, i))
                If Debug = True Then Console.WriteLine(String.Format("{0} {1} {2} {3}", _
                                        "BinToDec: ".PadRight(15), _
                                        ("LSB Char " & numchars(i)).PadRight(15), _
                                        ("String Char " & StringChars(i)).PadRight(15), _
                                        ("Total " & output).PadRight(15)))
            Next

            Return output
        Catch ex As Exception
            ' Only the message survives, so ArgumentException and OverflowException reach callers
            ' as the base Exception type with no inner exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Repeatedly halves the decimal string. Each pass appends dec Mod 2, so bits come out least
    ''' significant first. dec stays a String: Visual Basic converts it to a number at each
    ''' comparison and operation, and the integer quotient is stored back as text. For 6 the passes
    ''' give "011", which is reversed to "110".
    ''' </summary>
    Public Shared Function DecToBinConverter(ByVal dec As String) As String
        Try
            ' Visual Basic treats Nothing as the empty string in a String comparison, so both a
            ' null argument and "" are rejected here.
            If dec = Nothing Then
                Throw New ArgumentException("Input data string cannot be empty.")
            End If

            ' The first pattern alone requires every character to be a digit, so signs, decimal
            ' points and spaces fail. Negative and fractional values can't be converted.
            If Regex.IsMatch(dec, "^[0-9]+$") = False Or _
                Regex.IsMatch(dec, "[a-zA-Z]+") = True Then

                Throw New ArgumentException("Regex evaluation failed due to non numeric data.")
            End If

            Dim output As String = ""
            ' Counts the bits written since the last space. It is reset to 0 just before the
            ' increment below, so it reads 4 on every fourth bit.
            Dim count As Int16 = 1

            If Debug = True Then Console.WriteLine("Decimal to binary conversion: ")


            While dec <> 0
                If dec Mod 2 = 0 Then
                    output += "0"
                Else
                    output += "1"
                End If

                ' A space goes after every fourth bit that more bits follow, so after the
                ' reversal the groups are counted from the least significant end. For example,
                ' 37 gives "10 0101" and 15 gives "1111".
                If count = 4 And dec > 1 Then
                    output += " "
                    count = 0
                End If

                ' Integer division drops the bit just written, and the loop ends when the quotient
                ' reaches 0.
                dec = dec \ 2
                count += 1

                If Debug = True Then Console.WriteLine(String.Format("{0} {1} {2}", _
                                        "DecToBin: ".PadRight(15), _
                                        ("Dec \=2 " & dec).PadRight(15), _
                                        ("String Bin " & output).PadRight(15)))
            End While

            ' Turns the least-significant-first bits, spaces included, into reading order.
            Dim StringChars() = output.ToCharArray
            Dim length As Int16 = StringChars.Length
            Dim numchars(length) As Char

            ' The string is reversed to put the most significant bit first. An input of "0"
            ' produces no bits, and the function returns "0".
            output = Nothing
            For i As Integer = 0 To length - 1
                numchars(i) = StringChars(length - (i + 1))
                output += numchars(i)

                If Debug = True Then Console.WriteLine(String.Format("{0} {1} {2}", _
                                    "DecToBin: ".PadRight(15), _
                                    ("LSB Char " & numchars(i)).PadRight(15), _
                                    ("String Char " & StringChars(i)).PadRight(15)))
            Next

            Return If(output, "0")
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Mirrors BinToDecConverter in base 16. The digit i places from the right is looked up with
    ''' GetDecNumber and multiplied by 16 to the power i. For "1F" the steps add 15 and 16, giving
    ''' 31.
    ''' </summary>
    Public Shared Function HexToDecConverter(ByVal hex As String) As Decimal
        Try
            Dim StringChars() = hex.ToCharArray
            Dim length As Int16 = StringChars.Length

            If length <= 0 Then
                Throw New ArgumentException("Input data string cannot be empty.")
            End If

            Dim numchars(length) As Char
            Dim output As Decimal = 0

            If Debug = True Then Console.WriteLine("Hexadecimal to decimal conversion: ")

            For i As Integer = 0 To length - 1
                ' A character passes if it is a digit or an uppercase letter from A to F.
                ' Lowercase hex is rejected, which matches GetDecNumber, since it knows only
                ' uppercase.
                If Regex.IsMatch(StringChars(i).ToString, "^[0-9]+$") = False And _
                    Regex.IsMatch(StringChars(i).ToString, "[ABCDEF]+") = False Then

                    Throw New ArgumentException("Hex data is not in correct format.")
                End If

                numchars(i) = StringChars(length - (i + 1))
                output += GetDecNumber(numchars(i).ToString) * CDec(Numerics.BigInteger.Pow(16, i))
                If Debug = True Then Console.WriteLine(String.Format("{0} {1} {2} {3}", _
                                    "HexToDec: ".PadRight(15), _
                                    ("LSB Char " & numchars(i)).PadRight(15), _
                                    ("String Char " & StringChars(i)).PadRight(15), _
                                    ("Total " & output).PadRight(15)))
            Next

            Return output
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Divides by 16 in Double arithmetic and finds each hex digit from the fractional part of the
    ''' quotient, because that fraction times 16 is the remainder. The whole quotient, fraction
    ''' included, becomes the next dividend, and the loop stops once it falls below 1.
    ''' </summary>
    Public Shared Function DecToHexConverter(ByVal dec As String) As String
        Try
            If dec = Nothing Then
                Throw New ArgumentException("Input data string cannot be empty.")
            End If

            If Regex.IsMatch(dec, "^[0-9]+$") = False Or _
                Regex.IsMatch(dec, "[a-zA-Z]+") = True Then

                Throw New ArgumentException("Regex evaluation failed due to non numeric data.")
            End If

            Dim output As String = ""
            Dim remainder, quotient As Double
            Dim count As Int16 = 1

            If Debug = True Then Console.WriteLine("Decimal to hexadecimal conversion: ")

            ' The comparison converts the string to a number. An input of "0" never enters the
            ' loop, so the function returns "0".
            While dec >= 1
                ' For 31 the first pass gives 1.9375 and digit F. The next pass gives 0.12109375,
                ' which is cut to 0.121, and 0.121 * 16 = 1.936 truncates to 1. The digits "F1"
                ' reverse to "1F".
                quotient = dec / 16
                ' The fractional digits are read by splitting the Double's invariant text on
                ' ".", whatever separator the current culture prints.
                Dim number = quotient.ToString(Globalization.CultureInfo.InvariantCulture).Split(".")
                ' Split gives two parts only when the quotient has a fractional part.
                If number.Length = 2 Then
                    ' With at most four fractional digits, the divider lookup is limited to
                    ' GetDivider(0) through GetDivider(3).
                    If number(1).Length > 4 Then
                        number(1) = number(1).Substring(0, 4)
                    End If
                    ' For a fraction of 1 to 4 digits, GetDivider returns 10 raised to that
                    ' digit count. This turns the digit string back into its value, e.g. "25"
                    ' / 100 = 0.25.
                    Dim divider As Integer = GetDivider(number(1).Length - 1)
                    ' For 31, number(1) is "9375", the divider is 10000, and the remainder is
                    ' 0.9375 * 16 = 15.
                    remainder = (CDbl(number(1)) / divider) * 16
                    Dim num = remainder.ToString(Globalization.CultureInfo.InvariantCulture).Split(".")
                    ' Dropping everything after the point truncates the product to its whole part,
                    ' which is the digit.
                    If num.Length > 1 Then
                        remainder = CDbl(num(0))
                    End If
                Else
                    ' A whole quotient gives digit 0. For 32 the first pass yields "0", and the
                    ' second, from 2 / 16 = 0.125, yields 2, giving "20".
                    remainder = 0
                End If

                output += GetHexNumber(remainder)

                ' Groups digits the same way as DecToBinConverter: a space follows every fourth
                ' digit when more digits follow, counted from the least significant end.
                If count = 4 And quotient >= 1 Then
                    output += " "
                    count = 0
                End If

                ' The Double is stored back into the String parameter, so the next comparison and
                ' division convert it again.
                dec = quotient
                count += 1

                If Debug = True Then Console.WriteLine(String.Format("{0} {1} {2} {3}", _
                                    "DecToHex: ".PadRight(15), _
                                    ("Quotient " & quotient).PadRight(15), _
                                    ("Remainder " & remainder).PadRight(15), _
                                    ("String Hex " & output).PadRight(15)))
            End While

            ' Reverses the collected hex digits and spaces into reading order, using the same
            ' steps as DecToBinConverter.
            Dim StringChars() = output.ToCharArray
            Dim length As Int16 = StringChars.Length
            Dim numchars(length) As Char

            output = Nothing
            For i As Integer = 0 To length - 1
                numchars(i) = StringChars(length - (i + 1))
                output += numchars(i)

                If Debug = True Then Console.WriteLine(String.Format("{0} {1} {2}", _
                                    "DecToHex: ".PadRight(15), _
                                    ("LSB Char " & numchars(i)).PadRight(15), _
                                    ("String Char " & StringChars(i)).PadRight(15)))
            Next

            Return If(output, "0")
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Converts binary to hex without passing through decimal. Bits are cut into four-bit groups,
    ''' GetInt turns each group into an integer, and GetHexNumber turns each integer into one hex
    ''' character.
    ''' </summary>
    Public Shared Function BinToHexConverter(ByVal bin As String) As String
        Try
            Dim StringChars() = bin.ToCharArray
            Dim length As Int16 = StringChars.Length

            If length <= 0 Then
                Throw New ArgumentException("Input data string cannot be empty.")
            Else
                ' A lone "1" or "0" is returned at once. Any other single character falls through
                ' to the checks below and is rejected.
                If length = 1 Then
                    If bin = "1" Then
                        Return "1"
                    ElseIf bin = "0" Then
                        Return "0"
                    End If
                End If
            End If

            ' Holds one integer per group, stored as text. CInt rounds length / 4 to the nearest
            ' whole number, with ties going to even, and the array has one slot more than that. So
            ' 5 bits get 2 slots for 2 groups, and 10 bits get 3 slots for 3 groups.
            Dim numchars(CInt(length / 4)) As String
            Dim outputbin As String = ""
            ' Index of the next slot in numchars to fill.
            Dim counter As Integer = 0
            ' Counts the bits taken into the current group. It is reset to 0 on each flush and
            ' then incremented.
            Dim count As Integer = 1

            If Debug = True Then Console.WriteLine("Binary to hexadecimal conversion: ")

            For i As Integer = 0 To length - 1
                If Regex.IsMatch(StringChars(i).ToString, "^[0-9]+$") = False Or _
                    Regex.IsMatch(StringChars(i).ToString, "[a-zA-Z]+") = True Then

                    Throw New ArgumentException("Regex evaluation failed due to non numeric data.")
                End If

                If StringChars(i) <> "0" And StringChars(i) <> "1" Then
                    Throw New ArgumentException("Data in not correct binary format of 0-1")
                End If

                ' A group is flushed early when i + 1 equals length Mod 4, which closes the short
                ' leading group. When length is a multiple of 4 that value is 0 and is never
                ' reached, so only full groups are formed.
                outputbin += StringChars(i).ToString

                ' Bits are grouped in fours from the right end. The leading group holds the
                ' digits left over and is padded with leading zeros, e.g. "10101" becomes
                ' "0001" and "0101", giving 15.
                If count = 4 Or i + 1 = length Mod 4 Then
                    If outputbin.Length = 0 Then
                        outputbin = "0000"
                    ElseIf outputbin.Length = 1 Then
                        outputbin = "000" & outputbin
                    ElseIf outputbin.Length = 2 Then
                        outputbin = "00" & outputbin
                    ElseIf outputbin.Length = 3 Then
                        outputbin = "0" & outputbin
                    End If
                    ' A group of "0000" hits GetInt's default and gives 0, so a leading zero group
                    ' still produces a "0" digit; for example, "00001" gives "01".
                    numchars(counter) = GetInt(outputbin)
                    ' Nothing works as an empty start, because Visual Basic string concatenation
                    ' treats Nothing as "".
                    outputbin = Nothing
                    count = 0
                    counter += 1
                End If

                count += 1
            Next
            outputbin = Nothing
            ' Slots that no group filled stay Nothing and are skipped. The rest are converted back
            ' to integers and appended as hex digits in group order, most significant first.
            For i As Integer = 0 To numchars.Length - 1
                If numchars(i) IsNot Nothing Then
                    outputbin += GetHexNumber(CInt(numchars(i)))
                    If Debug = True Then Console.WriteLine(String.Format("{0} {1} {2}", _
                                        "BinToHex: ".PadRight(15), _
                                        ("Int Char " & numchars(i)).PadRight(15), _
                                        ("Hex Char " & outputbin).PadRight(15)))
                End If
            Next

            Return outputbin
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Expands each hex digit, left to right, into its four-bit pattern through GetDecNumber and
    ''' GetBinaryBit, followed by a space. So "1F" becomes "0001 1111 ", with a trailing space and
    ''' no leading zeros removed.
    ''' </summary>
    Public Shared Function HexToBinConverter(ByVal hex As String) As String
        Try
            Dim StringChars() = hex.ToCharArray
            Dim length As Int16 = StringChars.Length

            If length <= 0 Then
                Throw New ArgumentException("Input data string cannot be empty.")
            End If

            Dim output As String = ""
            If Debug = True Then Console.WriteLine("Hexadecimal to binary conversion: ")

            For i As Integer = 0 To length - 1
                ' Uses the same uppercase-only check as HexToDecConverter.
                If Regex.IsMatch(StringChars(i).ToString, "^[0-9]+$") = False And _
                    Regex.IsMatch(StringChars(i).ToString, "[ABCDEF]+") = False Then

                    Throw New ArgumentException("Hex data is not in correct format.")
                End If

                Dim num As Integer = GetDecNumber(StringChars(i).ToString)
                output += GetBinaryBit(num)
                output += " "

                If Debug = True Then Console.WriteLine(String.Format("{0} {1} {2}", _
                                        "BinToHex: ".PadRight(15), _
                                        ("Hex Char " & StringChars(i)).PadRight(15), _
                                        ("String Bin " & output).PadRight(15)))
            Next

            Return output
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps 0 to 15 onto one hex character. Any value outside that range falls through to "0".
    ''' </summary>
    Private Shared Function GetHexNumber(ByVal Ip As Integer) As String
        If Ip = 0 Then
            Return "0"
        ElseIf Ip = 1 Then
            Return "1"
        ElseIf Ip = 2 Then
            Return "2"
        ElseIf Ip = 3 Then
            Return "3"
        ElseIf Ip = 4 Then
            Return "4"
        ElseIf Ip = 5 Then
            Return "5"
        ElseIf Ip = 6 Then
            Return "6"
        ElseIf Ip = 7 Then
            Return "7"
        ElseIf Ip = 8 Then
            Return "8"
        ElseIf Ip = 9 Then
            Return "9"
        ElseIf Ip = 10 Then
            Return "A"
        ElseIf Ip = 11 Then
            Return "B"
        ElseIf Ip = 12 Then
            Return "C"
        ElseIf Ip = 13 Then
            Return "D"
        ElseIf Ip = 14 Then
            Return "E"
        ElseIf Ip = 15 Then
            Return "F"
        End If
        Return "0"
    End Function

    ''' <summary>
    ''' The inverse of GetHexNumber for single characters. Only uppercase letters are recognized,
    ''' and any other string returns 0.
    ''' </summary>
    Private Shared Function GetDecNumber(ByVal Ip As String) As Integer
        If Ip = "0" Then
            Return 0
        ElseIf Ip = "1" Then
            Return 1
        ElseIf Ip = "2" Then
            Return 2
        ElseIf Ip = "3" Then
            Return 3
        ElseIf Ip = "4" Then
            Return 4
        ElseIf Ip = "5" Then
            Return 5
        ElseIf Ip = "6" Then
            Return 6
        ElseIf Ip = "7" Then
            Return 7
        ElseIf Ip = "8" Then
            Return 8
        ElseIf Ip = "9" Then
            Return 9
        ElseIf Ip = "A" Then
            Return 10
        ElseIf Ip = "B" Then
            Return 11
        ElseIf Ip = "C" Then
            Return 12
        ElseIf Ip = "D" Then
            Return 13
        ElseIf Ip = "E" Then
            Return 14
        ElseIf Ip = "F" Then
            Return 15
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns the power of ten that turns a digit string of Ip + 1 characters back into a
    ''' fraction: 0 gives 10 and 3 gives 10000. Values outside 0 to 9 return 0.
    ''' </summary>
    Private Shared Function GetDivider(ByVal Ip As Integer) As Double
        If Ip = 0 Then
            Return 10
        ElseIf Ip = 1 Then
            Return 100
        ElseIf Ip = 2 Then
            Return 1000
        ElseIf Ip = 3 Then
            Return 10000
        ElseIf Ip = 4 Then
            Return 100000
        ElseIf Ip = 5 Then
            Return 1000000
        ElseIf Ip = 6 Then
            Return 1000000
        ElseIf Ip = 7 Then
            Return 10000000
        ElseIf Ip = 8 Then
            Return 100000000
        ElseIf Ip = 9 Then
            Return 1000000000
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Gives the four-bit pattern of 1 to 15, most significant bit first. Zero and any out-of-range
    ''' value fall through to "0000".
    ''' </summary>
    Private Shared Function GetBinaryBit(ByVal Ip As Integer) As String
        If Ip = 1 Then
            Return "0001"
        ElseIf Ip = 2 Then
            Return "0010"
        ElseIf Ip = 4 Then
            Return "0100"
        ElseIf Ip = 8 Then
            Return "1000"
        ElseIf Ip = 3 Then
            Return "0011"
        ElseIf Ip = 7 Then
            Return "0111"
        ElseIf Ip = 15 Then
            Return "1111"
        ElseIf Ip = 11 Then
            Return "1011"
        ElseIf Ip = 5 Then
            Return "0101"
        ElseIf Ip = 13 Then
            Return "1101"
        ElseIf Ip = 9 Then
            Return "1001"
        ElseIf Ip = 6 Then
            Return "0110"
        ElseIf Ip = 14 Then
            Return "1110"
        ElseIf Ip = 10 Then
            Return "1010"
        ElseIf Ip = 12 Then
            Return "1100"
        End If
        Return "0000"
    End Function

    ''' <summary>
    ''' The inverse of GetBinaryBit. It expects exactly four characters of 0 and 1, padded by the
    ''' caller; "0000" and any other string give 0.
    ''' </summary>
    Private Shared Function GetInt(ByVal Ip As String) As Integer
        If Ip = "0001" Then
            Return 1
        ElseIf Ip = "0010" Then
            Return 2
        ElseIf Ip = "0100" Then
            Return 4
        ElseIf Ip = "1000" Then
            Return 8
        ElseIf Ip = "0011" Then
            Return 3
        ElseIf Ip = "0111" Then
            Return 7
        ElseIf Ip = "1111" Then
            Return 15
        ElseIf Ip = "1011" Then
            Return 11
        ElseIf Ip = "0101" Then
            Return 5
        ElseIf Ip = "1101" Then
            Return 13
        ElseIf Ip = "1001" Then
            Return 9
        ElseIf Ip = "0110" Then
            Return 6
        ElseIf Ip = "1110" Then
            Return 14
        ElseIf Ip = "1010" Then
            Return 10
        ElseIf Ip = "1100" Then
            Return 12
        Else
            Return 0
        End If
    End Function
End Class
