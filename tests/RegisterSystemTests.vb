''' <summary>
''' Checks that Single and Integer values become two 16-bit register words and Double and Long
''' values become four, in both word orders. Also covers length checks on incoming arrays, NaN
''' rejection and debug tracing. The shared Console collection keeps these tests from running
''' alongside the number tests, which also redirect Console.Out.
''' </summary>
<Collection("Console")>
Public Class RegisterSystemTests

    <Fact>
    Public Sub Float_ConvertsToAndFromTwoRegisters()
        ' 1.0F has bit pattern 3F800000 hex, so with inverse False the low word 0 comes first and
        ' the high word 3F80 = 16256 comes second.
        Assert.Equal(1.0F, RegisterSystem.RegisterToFloat({0, 16256}, False))
        Assert.Equal({0, 16256}, RegisterSystem.FloatToRegisters(1.0F, False))
        Assert.Equal(1.0E+20F, RegisterSystem.RegisterToFloat(RegisterSystem.FloatToRegisters(1.0E+20F, False), False))
        ' 1.5F is 3FC00000 hex, so the high word is 3FC0 = 16320, and this runs under a comma
        ' separator to show culture does not matter.
        CommaCulture.Run(Sub() Assert.Equal({0, 16320}, RegisterSystem.FloatToRegisters(1.5F, False)))
    End Sub

    <Fact>
    Public Sub Int_ConvertsToAndFromTwoRegisters()
        ' 70000 = 1*65536 + 4464, so the low word is 4464 and the high word is 1.
        Assert.Equal(70000, RegisterSystem.RegisterToInt({4464, 1}, False))
        Assert.Equal({4464, 1}, RegisterSystem.IntToRegisters(70000, False))
    End Sub

    <Fact>
    Public Sub Double_ConvertsToAndFromFourRegisters()
        Assert.Equal(1.0, RegisterSystem.RegisterToDouble({0, 0, 0, 16368}, False))
        Assert.Equal({0, 0, 0, 16368}, RegisterSystem.DoubleToRegisters(1.0, False))
        Assert.Equal(1.0E+20, RegisterSystem.RegisterToDouble(RegisterSystem.DoubleToRegisters(1.0E+20, False), False))
        ' 1.5 as a double is 3FF8 followed by zeros, so only the top word is set, to 16376.
        CommaCulture.Run(Sub() Assert.Equal({0, 0, 0, 16376}, RegisterSystem.DoubleToRegisters(1.5, False)))
    End Sub

    <Fact>
    Public Sub Long_ConvertsToAndFromFourRegisters()
        ' -2 in two's complement is all ones except the lowest bit, so the low word is 65534 and
        ' the rest are 65535.
        Assert.Equal(-2L, RegisterSystem.RegisterToLong({65534, 65535, 65535, 65535}, False))
        Assert.Equal({65534, 65535, 65535, 65535}, RegisterSystem.LongToRegisters(-2L, False))
    End Sub

    <Fact>
    Public Sub Inverse_ReversesTheWordOrder()
        ' True puts the most significant word first for every type.
        Assert.Equal({16256, 0}, RegisterSystem.FloatToRegisters(1.0F, True))
        Assert.Equal(1.0F, RegisterSystem.RegisterToFloat({16256, 0}, True))
        Assert.Equal({1, 4464}, RegisterSystem.IntToRegisters(70000, True))
        Assert.Equal(70000, RegisterSystem.RegisterToInt({1, 4464}, True))
        Assert.Equal({16368, 0, 0, 0}, RegisterSystem.DoubleToRegisters(1.0, True))
        Assert.Equal(1.0, RegisterSystem.RegisterToDouble({16368, 0, 0, 0}, True))
        Assert.Equal({65535, 65535, 65535, 65534}, RegisterSystem.LongToRegisters(-2L, True))
        Assert.Equal(-2L, RegisterSystem.RegisterToLong({65535, 65535, 65535, 65534}, True))
    End Sub

    <Fact>
    Public Sub Registers_OfTheWrongLengthAreRejected()
        ' Length is checked exactly, so arrays that are too short and too long both throw.
        Assert.Equal("Input array length must be '2'", Assert.Throws(Of Exception)(Sub() RegisterSystem.RegisterToFloat({1, 2, 3}, False)).Message)
        Assert.Equal("Input array length must be '2'", Assert.Throws(Of Exception)(Sub() RegisterSystem.RegisterToInt({1}, False)).Message)
        Assert.Equal("Input array length must be '4'", Assert.Throws(Of Exception)(Sub() RegisterSystem.RegisterToDouble({1, 2}, False)).Message)
        Assert.Equal("Input array length must be '4'", Assert.Throws(Of Exception)(Sub() RegisterSystem.RegisterToLong({1, 2, 3, 4, 5}, False)).Message)
    End Sub

    <Fact>
    Public Sub FloatToRegisters_RejectsNaN()
        Assert.Equal("Invalid data entry in float, Float must be number only.",
                     Assert.Throws(Of Exception)(Sub() RegisterSystem.FloatToRegisters(Single.NaN, False)).Message)
    End Sub

    <Fact>
    Public Sub Debug_WritesStepsToTheConsole()
        Dim original = Console.Out
        Dim captured As New IO.StringWriter()
        Console.SetOut(captured)
        RegisterSystem.Debug = True
        Try
            RegisterSystem.FloatToRegisters(1.0F, False)
        Finally
            RegisterSystem.Debug = False
            Console.SetOut(original)
        End Try
        Assert.Contains("Float to registers conversion", captured.ToString())
    End Sub

End Class
