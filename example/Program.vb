''' <summary>
''' Runs the converters as a demonstration: 31 to hex and back, 37 to grouped binary, and 1.5 to two
''' register words that are then read back as a float.
''' </summary>
Module Program

    Sub Main()
        Dim hex = NumberSystem.DecToHexConverter("31")
        Console.WriteLine("31 in hex: " & hex)
        Console.WriteLine(hex & " in decimal: " & NumberSystem.HexToDecConverter(hex))
        Console.WriteLine("37 in binary: " & NumberSystem.DecToBinConverter("37"))

        Dim registers = RegisterSystem.FloatToRegisters(1.5F, False)
        Console.WriteLine("1.5 as registers: " & String.Join(", ", registers))
        Console.WriteLine("Registers back to float: " & RegisterSystem.RegisterToFloat(registers, False))
    End Sub

End Module
