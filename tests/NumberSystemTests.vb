''' <summary>
''' Checks the text converters between binary, decimal and hexadecimal: digit order, four-bit
''' grouping in binary output, rejection of empty or malformed text, and debug tracing. The Console
''' collection stops these tests from running in parallel with others that redirect Console.Out and
''' flip a shared Debug flag.
''' </summary>
<Collection("Console")>
Public Class NumberSystemTests

    <Fact>
    Public Sub BinToDecConverter_ReadsBitsFromTheRight()
        ' Bits weigh from the rightmost digit: 1*4 + 1*2 + 0*1 = 6.
        Assert.Equal(6D, NumberSystem.BinToDecConverter("110"))
    End Sub

    <Fact>
    Public Sub DecToBinConverter_GroupsBitsInFoursFromTheRight()
        ' 37 is 100101, and grouping in fours from the right leaves the leading 10 as a short
        ' group.
        Assert.Equal("10 0101", NumberSystem.DecToBinConverter("37"))
        Assert.Equal("0", NumberSystem.DecToBinConverter("0"))
    End Sub

    <Fact>
    Public Sub HexToDecConverter_ReadsDigitsFromTheRight()
        Assert.Equal(31D, NumberSystem.HexToDecConverter("1F"))
    End Sub

    <Fact>
    Public Sub DecToHexConverter_GivesHexDigits()
        Assert.Equal("1F", NumberSystem.DecToHexConverter("31"))
        Assert.Equal("8", NumberSystem.DecToHexConverter("8"))
        Assert.Equal("80", NumberSystem.DecToHexConverter("128"))
        Assert.Equal("0", NumberSystem.DecToHexConverter("0"))
        ' Repeated under a comma decimal separator, so the result cannot depend on culture.
        CommaCulture.Run(Sub() Assert.Equal("1F", NumberSystem.DecToHexConverter("31")))
    End Sub

    <Fact>
    Public Sub BinToHexConverter_GivesOneDigitPerFourBits()
        Assert.Equal("FA", NumberSystem.BinToHexConverter("11111010"))
        Assert.Equal("5", NumberSystem.BinToHexConverter("101"))
        ' Grouping runs from the right: 10101 splits as 1 and 0101, giving 15, and 100000000
        ' splits as 1, 0000 and 0000, giving 100.
        Assert.Equal("15", NumberSystem.BinToHexConverter("10101"))
        Assert.Equal("100", NumberSystem.BinToHexConverter("100000000"))
    End Sub

    <Fact>
    Public Sub HexToBinConverter_GivesFourBitsAndASpacePerDigit()
        ' Each hex digit becomes four bits plus a space, so the output ends with a trailing space.
        Assert.Equal("1010 0011 ", NumberSystem.HexToBinConverter("A3"))
    End Sub

    <Fact>
    Public Sub EmptyInput_IsRejectedByEveryConverter()
        Dim calls As New List(Of Action) From {
            Sub() NumberSystem.BinToDecConverter(""), Sub() NumberSystem.DecToBinConverter(""),
            Sub() NumberSystem.HexToDecConverter(""), Sub() NumberSystem.DecToHexConverter(""),
            Sub() NumberSystem.BinToHexConverter(""), Sub() NumberSystem.HexToBinConverter("")}
        For Each c In calls
            ' Assert.Throws matches the exact type, so every converter must throw a plain
            ' Exception with this message, not a subclass.
            Assert.Equal("Input data string cannot be empty.", Assert.Throws(Of Exception)(c).Message)
        Next
    End Sub

    <Fact>
    Public Sub BinaryText_RejectsDigitsOutsideZeroAndOne()
        Const message = "Data in not correct binary format of 0-1"
        Assert.Equal(message, Assert.Throws(Of Exception)(Sub() NumberSystem.BinToDecConverter("102")).Message)
        Assert.Equal(message, Assert.Throws(Of Exception)(Sub() NumberSystem.BinToHexConverter("10201")).Message)
    End Sub

    <Fact>
    Public Sub HexText_RejectsLowercaseAndCharactersOutsideAToF()
        Const message = "Hex data is not in correct format."
        ' Only uppercase A-F count as hex letters, so 1f fails on the lowercase f and G1 fails on
        ' the G.
        Assert.Equal(message, Assert.Throws(Of Exception)(Sub() NumberSystem.HexToDecConverter("1f")).Message)
        Assert.Equal(message, Assert.Throws(Of Exception)(Sub() NumberSystem.HexToBinConverter("G1")).Message)
    End Sub

    <Fact>
    Public Sub DecimalText_RejectsNonNumericData()
        Const message = "Regex evaluation failed due to non numeric data."
        Assert.Equal(message, Assert.Throws(Of Exception)(Sub() NumberSystem.DecToBinConverter("12a")).Message)
        Assert.Equal(message, Assert.Throws(Of Exception)(Sub() NumberSystem.DecToHexConverter("-5")).Message)
    End Sub

    <Fact>
    Public Sub Debug_WritesStepsToTheConsole()
        Dim original = Console.Out
        Dim captured As New IO.StringWriter()
        Console.SetOut(captured)
        NumberSystem.Debug = True
        Try
            NumberSystem.HexToDecConverter("1F")
        Finally
            ' Finally resets the shared flag and the console writer, so a failed assertion cannot
            ' leave tracing on for later tests.
            NumberSystem.Debug = False
            Console.SetOut(original)
        End Try
        Assert.Contains("Hexadecimal to decimal conversion", captured.ToString())
    End Sub

End Class
