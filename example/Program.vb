''' <summary>
''' Example: checks the command line's text with Hirakana.IsMatch.
''' Arguments: pattern (0-14), text, extra condition ("" for none), intFixation (0 fixed/1 within), maximum (0 for the text's length).
''' </summary>
Module Program
    Sub Main(args As String())
        Dim hk As New Hirakana()
        Dim text As String = args(1)
        Dim result As Integer
        Dim message As String = ""
        Console.WriteLine(hk.Version())
        hk.IsMatch(CInt(args(0)), text, args(2), CInt(args(3)), CInt(args(4)), result, message)
        Console.WriteLine("Code: " & result)
        Console.WriteLine("Message: " & message)
        Console.WriteLine("Text: " & text)
    End Sub
End Module
