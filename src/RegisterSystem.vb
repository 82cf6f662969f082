Imports System.Text.RegularExpressions

''' <summary>
''' All members are Shared. Each register is one Integer carrying a 16-bit word. Byte positions and
''' examples below assume BitConverter.IsLittleEndian is True, where index 0 is the least
''' significant byte.
''' </summary>
Public Class RegisterSystem

    ''' <summary>
    ''' Shared by every caller in the process. When True, every conversion writes its registers and
    ''' bytes to the console.
    ''' </summary>
    Public Shared Debug As Boolean = False

    ''' <summary>
    ''' Convert 2 registers to Single/Float type
    ''' </summary>
    ''' <param name="Reg">Input registers to convert to float</param>
    ''' <param name="Inverse">Inverse the order of the registers</param>
    ''' <returns>Converted float/single</returns>
    Public Shared Function RegisterToFloat(Reg() As Integer, Inverse As Boolean) As Single

        ' Reg must hold exactly two elements; Nothing or any other length ends in the Catch below.
        Try
            'Error if array length is not equal with 2
            If Reg.Length <> 2 Then Throw New ArgumentException("Input array length must be '2'")

            'Check input data types
            If Regex.IsMatch(Reg(0).ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Reg(0).ToString, "[a-zA-Z]+") = True Or Regex.IsMatch(Reg(1).ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Reg(1).ToString, "[a-zA-Z]+") = True Then Throw New ArgumentException("Invalid data entry in registers, Registers must be integer only.")

            'Rearrange the input registers
            Dim VarHiReg As Integer : Dim VarLoReg As Integer

            ' Inverse only changes which register supplies the leading (least significant) bytes.
            If Not Inverse Then : VarHiReg = Reg(0) : VarLoReg = Reg(1)
            Else : VarHiReg = Reg(1) : VarLoReg = Reg(0) : End If

            'Create byte array
            Dim Byte_VarHiReg() As Byte = BitConverter.GetBytes(VarHiReg)
            Dim Byte_VarLoReg() As Byte = BitConverter.GetBytes(VarLoReg)
            ' Only bytes 0 and 1 of each GetBytes result are kept. These are the low 16 bits, so
            ' 65535 and -1 both give FF FF and anything above 16 bits is dropped. The first
            ' register's bytes land at offset 0, so ToSingle reads it as the low-order half: {0,
            ' 16256} gives 00 00 80 3F, which is 1.0.
            Dim Byte_Concat() As Byte = {Byte_VarHiReg(0), Byte_VarHiReg(1), Byte_VarLoReg(0), Byte_VarLoReg(1)}

            'Debug
            If Debug Then
                Console.WriteLine("Registers to float conversion: ")
                Console.WriteLine(String.Format("{0} {1} {2}", "High Register".PadRight(25), ("Data " & Reg(1)).PadRight(15), ("Bytes " & Byte_VarHiReg(0).ToString & "-" & Byte_VarHiReg(1).ToString)))
                Console.WriteLine(String.Format("{0} {1} {2}", "Low Register".PadRight(25), ("Data " & Reg(0)).PadRight(15), ("Bytes " & Byte_VarLoReg(0).ToString & "-" & Byte_VarLoReg(1).ToString)))
            End If

            'Output
            Return BitConverter.ToSingle(Byte_Concat, 0)

        Catch ex As Exception
            ' Every failure reaches the caller as a plain Exception holding only the message. This
            ' includes the ArgumentException above and the error raised when Reg is Nothing. The
            ' original type and stack trace are not kept, so callers can only catch Exception.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Convert Single/Float type to 2 registers
    ''' </summary>
    ''' <param name="Float">Input float/single to convert to register</param>
    ''' <param name="Inverse">Inverse the order of the registers</param>
    ''' <returns>Converted registers</returns>
    Public Shared Function FloatToRegisters(Float As Single, Inverse As Boolean) As Integer()

        ' Rejects NaN and the infinities, because the letters fail the patterns. The value is
        ' written in fixed-point invariant text, so exponent values such as 1E+20 and a current
        ' culture that writes a comma as decimal separator pass.
        Try
            'Check input data types
            If Regex.IsMatch(Float.ToString("F", Globalization.CultureInfo.InvariantCulture), "^[0-9-.]+$") = False Or Regex.IsMatch(Float.ToString("F", Globalization.CultureInfo.InvariantCulture), "[a-zA-Z]+") = True Then Throw New ArgumentException("Invalid data entry in float, Float must be number only.")

            'Convert float to byte array
            Dim Bytes() As Byte = BitConverter.GetBytes(Float)

            'Separate the bytes
            Dim Byte_VarHiReg() As Byte = {Bytes(0), Bytes(1), 0, 0} : Dim Byte_VarLoReg() As Byte = {Bytes(2), Bytes(3), 0, 0}

            'Debug
            If Debug Then
                Console.WriteLine("Float to registers conversion: ")
                Console.WriteLine(String.Format("{0} {1} {2} {3}", "Float (Single)".PadRight(25), ("Data " & Float).PadRight(15), ("High Bytes " & Byte_VarHiReg(0).ToString & "-" & Byte_VarHiReg(1).ToString & "-" & Byte_VarHiReg(2).ToString & "-" & Byte_VarHiReg(3).ToString).PadRight(15), ("Low Bytes " & Byte_VarLoReg(0).ToString & "-" & Byte_VarLoReg(1).ToString & "-" & Byte_VarLoReg(2).ToString & "-" & Byte_VarLoReg(3).ToString)))
            End If

            'Output
            If Not Inverse Then
                ' Each register is two float bytes padded with two zero bytes, so it always lies
                ' in 0..65535 and is never negative. For 1.0 the bytes are 00 00 80 3F, giving {0,
                ' 16256}. RegisterToFloat with the same Inverse flag turns that back into 1.0.
                Return {BitConverter.ToInt32(Byte_VarHiReg, 0), BitConverter.ToInt32(Byte_VarLoReg, 0)}
            Else
                Return {BitConverter.ToInt32(Byte_VarLoReg, 0), BitConverter.ToInt32(Byte_VarHiReg, 0)}
            End If

        Catch ex As Exception
            ' Callers see a plain Exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Convert 2 registers to Integer type
    ''' </summary>
    ''' <param name="Reg">Input registers to convert to integer</param>
    ''' <param name="Inverse">Inverse the order of the registers</param>
    ''' <returns>Converted integer</returns>
    Public Shared Function RegisterToInt(Reg() As Integer, Inverse As Boolean) As Integer

        Try
            'Error if array length is not equal with 2
            If Reg.Length <> 2 Then Throw New ArgumentException("Input array length must be '2'")

            'Check input data types
            If Regex.IsMatch(Reg(0).ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Reg(0).ToString, "[a-zA-Z]+") = True Or Regex.IsMatch(Reg(1).ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Reg(1).ToString, "[a-zA-Z]+") = True Then Throw New ArgumentException("Invalid data entry in registers, Registers must be integer only.")

            'Rearrange input registers
            Dim VarHiReg As Integer : Dim VarLoReg As Integer

            If Not Inverse Then : VarHiReg = Reg(0) : VarLoReg = Reg(1)
            Else : VarHiReg = Reg(1) : VarLoReg = Reg(0) : End If

            'Create byte array
            Dim Byte_VarHiReg() As Byte = BitConverter.GetBytes(VarHiReg)
            Dim Byte_VarLoReg() As Byte = BitConverter.GetBytes(VarLoReg)
            ' Same layout as RegisterToFloat: {65535, 65535} gives FF FF FF FF, which is -1. A
            ' register of -1 instead of 65535 gives the same result, because only its low 16 bits
            ' are read.
            Dim Byte_Concat() As Byte = {Byte_VarHiReg(0), Byte_VarHiReg(1), Byte_VarLoReg(0), Byte_VarLoReg(1)}

            'Debug
            If Debug Then
                Console.WriteLine("Registers to Int32 conversion: ")
                Console.WriteLine(String.Format("{0} {1} {2}", "High Register".PadRight(25), ("Data " & Reg(1)).PadRight(15), ("Bytes " & Byte_VarHiReg(0).ToString & "-" & Byte_VarHiReg(1).ToString)))
                Console.WriteLine(String.Format("{0} {1} {2}", "Low Register".PadRight(25), ("Data " & Reg(0)).PadRight(15), ("Bytes " & Byte_VarLoReg(0).ToString & "-" & Byte_VarLoReg(1).ToString)))
            End If

            'Output
            Return BitConverter.ToInt32(Byte_Concat, 0)

        Catch ex As Exception
            ' Callers see a plain Exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Convert Int32 type to 2 registers
    ''' </summary>
    ''' <param name="Int">Input Int32 to convert to register</param>
    ''' <param name="Inverse">Inverse the order of the registers</param>
    ''' <returns>Converted registers</returns>
    Public Shared Function IntToRegisters(Int As Integer, Inverse As Boolean) As Integer()

        Try
            'Check input data types
            If Regex.IsMatch(Int.ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Int.ToString, "[a-zA-Z]+") = True Then Throw New ArgumentException("Invalid data entry in Int32, Int32 must be number only.")

            'Convert int to byte array
            Dim Bytes() As Byte = BitConverter.GetBytes(Int)

            'Separate the bytes
            Dim Byte_VarHiReg() As Byte = {Bytes(0), Bytes(1), 0, 0} : Dim Byte_VarLoReg() As Byte = {Bytes(2), Bytes(3), 0, 0}

            'Debug
            If Debug Then
                Console.WriteLine("Int32 to registers conversion: ")
                Console.WriteLine(String.Format("{0} {1} {2} {3}", "Int32".PadRight(25), ("Data " & Int).PadRight(15), ("High Bytes " & Byte_VarHiReg(0).ToString & "-" & Byte_VarHiReg(1).ToString & "-" & Byte_VarHiReg(2).ToString & "-" & Byte_VarHiReg(3).ToString).PadRight(15), ("Low Bytes " & Byte_VarLoReg(0).ToString & "-" & Byte_VarLoReg(1).ToString & "-" & Byte_VarLoReg(2).ToString & "-" & Byte_VarLoReg(3).ToString)))
            End If

            'Output
            If Not Inverse Then
                ' Registers come out unsigned in 0..65535: -1 gives {65535, 65535} and 70000 gives
                ' {4464, 1}. RegisterToInt with the same Inverse flag restores the value.
                Return {BitConverter.ToInt32(Byte_VarHiReg, 0), BitConverter.ToInt32(Byte_VarLoReg, 0)}
            Else
                Return {BitConverter.ToInt32(Byte_VarLoReg, 0), BitConverter.ToInt32(Byte_VarHiReg, 0)}
            End If

        Catch ex As Exception
            ' Callers see a plain Exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Convert 4 registers to Double type
    ''' </summary>
    ''' <param name="Reg">Input registers to convert to double</param>
    ''' <param name="Inverse">Inverse the order of the registers</param>
    ''' <returns>Converted double</returns>
    Public Shared Function RegisterToDouble(Reg() As Integer, Inverse As Boolean) As Double

        ' Reg must hold exactly four elements; Nothing or any other length ends in the Catch
        ' below.
        Try
            'Error if array length is not equal with 4
            If Reg.Length <> 4 Then Throw New ArgumentException("Input array length must be '4'")

            'Check input data types
            If Regex.IsMatch(Reg(0).ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Reg(0).ToString, "[a-zA-Z]+") = True Or Regex.IsMatch(Reg(1).ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Reg(1).ToString, "[a-zA-Z]+") = True Then Throw New ArgumentException("Invalid data entry in registers, Registers must be integer only.")

            'Rearrange input registers
            Dim VarHiReg As Integer : Dim VarHiLoReg As Integer : Dim VarLoHiReg As Integer : Dim VarLoReg As Integer

            ' Inverse reverses all four registers rather than swapping within pairs, so Reg(3)
            ' then supplies the least significant word.
            If Not Inverse Then : VarHiReg = Reg(0) : VarHiLoReg = Reg(1) : VarLoHiReg = Reg(2) : VarLoReg = Reg(3)
            Else : VarHiReg = Reg(3) : VarHiLoReg = Reg(2) : VarLoHiReg = Reg(1) : VarLoReg = Reg(0) : End If

            'Create byte array
            Dim Byte_VarHiReg() As Byte = BitConverter.GetBytes(VarHiReg)
            Dim Byte_VarHiLoReg() As Byte = BitConverter.GetBytes(VarHiLoReg)
            Dim Byte_VarLoHiReg() As Byte = BitConverter.GetBytes(VarLoHiReg)
            Dim Byte_VarLoReg() As Byte = BitConverter.GetBytes(VarLoReg)
            ' Eight bytes are built from the low 16 bits of each register. With Inverse False,
            ' Reg(0) supplies the least significant word, so {0, 0, 0, 16368} gives 00 00 00 00 00
            ' 00 F0 3F, which is 1.0.
            Dim Byte_Concat() As Byte = {Byte_VarHiReg(0), Byte_VarHiReg(1), Byte_VarHiLoReg(0), Byte_VarHiLoReg(1), Byte_VarLoHiReg(0), Byte_VarLoHiReg(1), Byte_VarLoReg(0), Byte_VarLoReg(1)}

            'Debug
            If Debug Then
                Console.WriteLine("Registers to double conversion: ")
                Console.WriteLine(String.Format("{0} {1} {2}", "High Register".PadRight(25), ("Data " & Reg(3)).PadRight(15), ("Bytes " & Byte_VarHiReg(0).ToString & "-" & Byte_VarHiReg(1).ToString)))
                Console.WriteLine(String.Format("{0} {1} {2}", "High Low Register".PadRight(25), ("Data " & Reg(2)).PadRight(15), ("Bytes " & Byte_VarHiLoReg(0).ToString & "-" & Byte_VarHiLoReg(1).ToString)))
                Console.WriteLine(String.Format("{0} {1} {2}", "Low High Register".PadRight(25), ("Data " & Reg(1)).PadRight(15), ("Bytes " & Byte_VarLoHiReg(0).ToString & "-" & Byte_VarLoHiReg(1).ToString)))
                Console.WriteLine(String.Format("{0} {1} {2}", "Low Register".PadRight(25), ("Data " & Reg(0)).PadRight(15), ("Bytes " & Byte_VarLoReg(0).ToString & "-" & Byte_VarLoReg(1).ToString)))
            End If

            'Output
            Return BitConverter.ToDouble(Byte_Concat, 0)

        Catch ex As Exception
            ' Callers see a plain Exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Convert Double type to 4 registers
    ''' </summary>
    ''' <param name="Dbl">Input double to convert to registers</param>
    ''' <param name="Inverse">Inverse the order of the registers</param>
    ''' <returns>Converted registers</returns>
    Public Shared Function DoubleToRegisters(Dbl As Double, Inverse As Boolean) As Integer()

        ' Same rule as FloatToRegisters: NaN and the infinities are rejected.
        Try
            'Check input data types
            If Regex.IsMatch(Dbl.ToString("F", Globalization.CultureInfo.InvariantCulture), "^[0-9-.]+$") = False Or Regex.IsMatch(Dbl.ToString("F", Globalization.CultureInfo.InvariantCulture), "[a-zA-Z]+") = True Then Throw New ArgumentException("Invalid data entry in float, Float must be number only.")

            'Convert double to byte array
            Dim Bytes() As Byte = BitConverter.GetBytes(Dbl)

            'Separate the bytes
            Dim Byte_VarHiReg() As Byte = {Bytes(0), Bytes(1), 0, 0} : Dim Byte_VarHiLoReg() As Byte = {Bytes(2), Bytes(3), 0, 0}
            ' Zero padding keeps each word in 0..65535 when read back with ToInt32.
            Dim Byte_VarLoHiReg() As Byte = {Bytes(4), Bytes(5), 0, 0} : Dim Byte_VarLoReg() As Byte = {Bytes(6), Bytes(7), 0, 0}

            'Debug
            If Debug Then
                Console.WriteLine("Float to registers conversion: ")
                Console.WriteLine(String.Format("{0} {1} {2} {3} {4} {5}", "Double".PadRight(15), ("Data " & Dbl).PadRight(25), ("High Bytes " & Byte_VarHiReg(0).ToString & "-" & Byte_VarHiReg(1).ToString & "-" & Byte_VarHiReg(2).ToString & "-" & Byte_VarHiReg(3).ToString).PadRight(15), ("High Low Bytes " & Byte_VarHiLoReg(0).ToString & "-" & Byte_VarHiLoReg(1).ToString & "-" & Byte_VarHiLoReg(2).ToString & "-" & Byte_VarHiLoReg(3).ToString).PadRight(15), ("Low High Bytes " & Byte_VarLoHiReg(0).ToString & "-" & Byte_VarLoHiReg(1).ToString & "-" & Byte_VarLoHiReg(2).ToString & "-" & Byte_VarLoHiReg(3).ToString).PadRight(15), ("Low Bytes " & Byte_VarLoReg(0).ToString & "-" & Byte_VarLoReg(1).ToString & "-" & Byte_VarLoReg(2).ToString & "-" & Byte_VarLoReg(3).ToString)))
            End If

            'Output
            If Not Inverse Then
                ' Four unsigned words, least significant first: 1.0 gives {0, 0, 0, 16368}. With
                ' Inverse the array is fully reversed to {16368, 0, 0, 0}.
                Return {BitConverter.ToInt32(Byte_VarHiReg, 0), BitConverter.ToInt32(Byte_VarHiLoReg, 0), BitConverter.ToInt32(Byte_VarLoHiReg, 0), BitConverter.ToInt32(Byte_VarLoReg, 0)}
            Else
                Return {BitConverter.ToInt32(Byte_VarLoReg, 0), BitConverter.ToInt32(Byte_VarLoHiReg, 0), BitConverter.ToInt32(Byte_VarHiLoReg, 0), BitConverter.ToInt32(Byte_VarHiReg, 0)}
            End If

        Catch ex As Exception
            ' Callers see a plain Exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Convert 4 registers to Long (Int64) type
    ''' </summary>
    ''' <param name="Reg">Input registers to convert to Long (Int64)</param>
    ''' <param name="Inverse">Inverse the order of the registers</param>
    ''' <returns>Converted Long (Int64)</returns>
    Public Shared Function RegisterToLong(Reg() As Integer, Inverse As Boolean) As Long

        Try
            'Error if array length is not equal with 4
            If Reg.Length <> 4 Then Throw New ArgumentException("Input array length must be '4'")

            'Check input data types
            If Regex.IsMatch(Reg(0).ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Reg(0).ToString, "[a-zA-Z]+") = True Or Regex.IsMatch(Reg(1).ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Reg(1).ToString, "[a-zA-Z]+") = True Then Throw New ArgumentException("Invalid data entry in registers, Registers must be integer only.")

            'Rearrange input registers
            Dim VarHiReg As Integer : Dim VarHiLoReg As Integer : Dim VarLoHiReg As Integer : Dim VarLoReg As Integer

            If Not Inverse Then : VarHiReg = Reg(0) : VarHiLoReg = Reg(1) : VarLoHiReg = Reg(2) : VarLoReg = Reg(3)
            Else : VarHiReg = Reg(3) : VarHiLoReg = Reg(2) : VarLoHiReg = Reg(1) : VarLoReg = Reg(0) : End If

            'Create byte array
            Dim Byte_VarHiReg() As Byte = BitConverter.GetBytes(VarHiReg)
            Dim Byte_VarHiLoReg() As Byte = BitConverter.GetBytes(VarHiLoReg)
            Dim Byte_VarLoHiReg() As Byte = BitConverter.GetBytes(VarLoHiReg)
            Dim Byte_VarLoReg() As Byte = BitConverter.GetBytes(VarLoReg)
            ' Same layout as RegisterToDouble, read as Int64: {65534, 65535, 65535, 65535} gives
            ' -2.
            Dim Byte_Concat() As Byte = {Byte_VarHiReg(0), Byte_VarHiReg(1), Byte_VarHiLoReg(0), Byte_VarHiLoReg(1), Byte_VarLoHiReg(0), Byte_VarLoHiReg(1), Byte_VarLoReg(0), Byte_VarLoReg(1)}

            'Debug
            If Debug Then
                Console.WriteLine("Registers to Int64 (Long) conversion: ")
                Console.WriteLine(String.Format("{0} {1} {2}", "High Register".PadRight(25), ("Data " & Reg(3)).PadRight(15), ("Bytes " & Byte_VarHiReg(0).ToString & "-" & Byte_VarHiReg(1).ToString)))
                Console.WriteLine(String.Format("{0} {1} {2}", "High Low Register".PadRight(25), ("Data " & Reg(2)).PadRight(15), ("Bytes " & Byte_VarHiLoReg(0).ToString & "-" & Byte_VarHiLoReg(1).ToString)))
                Console.WriteLine(String.Format("{0} {1} {2}", "Low High Register".PadRight(25), ("Data " & Reg(1)).PadRight(15), ("Bytes " & Byte_VarLoHiReg(0).ToString & "-" & Byte_VarLoHiReg(1).ToString)))
                Console.WriteLine(String.Format("{0} {1} {2}", "Low Register".PadRight(25), ("Data " & Reg(0)).PadRight(15), ("Bytes " & Byte_VarLoReg(0).ToString & "-" & Byte_VarLoReg(1).ToString)))
            End If

            'Output
            Return BitConverter.ToInt64(Byte_Concat, 0)

        Catch ex As Exception
            ' Callers see a plain Exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Convert Long (Int64) type to 4 registers
    ''' </summary>
    ''' <param name="Int">Input Long (Int64) to convert to registers</param>
    ''' <param name="Inverse">Inverse the order of the registers</param>
    ''' <returns>Converted registers</returns>
    Public Shared Function LongToRegisters(Int As Long, Inverse As Boolean) As Integer()

        Try
            'Check input data types
            If Regex.IsMatch(Int.ToString, "^[0-9-]+$") = False Or Regex.IsMatch(Int.ToString, "[a-zA-Z]+") = True Then Throw New ArgumentException("Invalid data entry in Int64, Int64 must be number only.")

            'Convert long to byte array
            Dim Bytes() As Byte = BitConverter.GetBytes(Int)

            'Separate the bytes
            Dim Byte_VarHiReg() As Byte = {Bytes(0), Bytes(1), 0, 0} : Dim Byte_VarHiLoReg() As Byte = {Bytes(2), Bytes(3), 0, 0}
            ' Zero padding keeps each word in 0..65535 when read back with ToInt32.
            Dim Byte_VarLoHiReg() As Byte = {Bytes(4), Bytes(5), 0, 0} : Dim Byte_VarLoReg() As Byte = {Bytes(6), Bytes(7), 0, 0}

            'Debug
            If Debug Then
                Console.WriteLine("Int64 (Long) to registers conversion: ")
                Console.WriteLine(String.Format("{0} {1} {2} {3} {4} {5}", "Int32".PadRight(25), ("Data " & Int).PadRight(15), ("High Bytes " & Byte_VarHiReg(0).ToString & "-" & Byte_VarHiReg(1).ToString & "-" & Byte_VarHiReg(2).ToString & "-" & Byte_VarHiReg(3).ToString).PadRight(15), ("High Low Bytes " & Byte_VarHiLoReg(0).ToString & "-" & Byte_VarHiLoReg(1).ToString & "-" & Byte_VarHiLoReg(2).ToString & "-" & Byte_VarHiLoReg(3).ToString).PadRight(15), ("Low High Bytes " & Byte_VarLoHiReg(0).ToString & "-" & Byte_VarLoHiReg(1).ToString & "-" & Byte_VarLoHiReg(2).ToString & "-" & Byte_VarLoHiReg(3).ToString).PadRight(15), ("Low Bytes " & Byte_VarLoReg(0).ToString & "-" & Byte_VarLoReg(1).ToString & "-" & Byte_VarLoReg(2).ToString & "-" & Byte_VarLoReg(3).ToString)))
            End If

            'Output
            If Not Inverse Then
                ' 1 gives {1, 0, 0, 0} and -2 gives {65534, 65535, 65535, 65535}. RegisterToLong
                ' with the same Inverse flag restores the value.
                Return {BitConverter.ToInt32(Byte_VarHiReg, 0), BitConverter.ToInt32(Byte_VarHiLoReg, 0), BitConverter.ToInt32(Byte_VarLoHiReg, 0), BitConverter.ToInt32(Byte_VarLoReg, 0)}
            Else
                Return {BitConverter.ToInt32(Byte_VarLoReg, 0), BitConverter.ToInt32(Byte_VarLoHiReg, 0), BitConverter.ToInt32(Byte_VarHiLoReg, 0), BitConverter.ToInt32(Byte_VarHiReg, 0)}
            End If

        Catch ex As Exception
            ' Callers see a plain Exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
