''' <summary>
''' Runs a test step under a culture that writes a comma as decimal separator.
''' </summary>
Friend Module CommaCulture

    Friend Sub Run(steps As Action)
        Dim original = Globalization.CultureInfo.CurrentCulture
        Dim comma = CType(Globalization.CultureInfo.InvariantCulture.Clone(), Globalization.CultureInfo)
        comma.NumberFormat.NumberDecimalSeparator = ","
        Globalization.CultureInfo.CurrentCulture = comma
        Try
            steps()
        Finally
            Globalization.CultureInfo.CurrentCulture = original
        End Try
    End Sub

End Module
