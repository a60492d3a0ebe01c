''' <summary>Reads three neighbouring fragments from the table and writes each on its own line.</summary>
Module Program
    Sub Main()
        Console.WriteLine(StringTable.TextAt0Len12())
        Console.WriteLine(StringTable.TextAt12Len12())
        Console.WriteLine(StringTable.TextAt24Len14())
    End Sub
End Module
