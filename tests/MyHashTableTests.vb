''' <summary>
''' Comparing key sets and formatting a line.
''' </summary>
Public Class MyHashTableTests

    <Fact>
    Public Sub CompareToLooksAtCountAndKeysOnly()
        Dim table As New MyHashTable From {{"instr", 1}, {"endin", 2}}
        ' The counts match and the keys are the same set in a different order, so the result is 0
        ' even though the values differ.
        Assert.Equal(0, table.CompareTo(New Hashtable From {{"endin", 20}, {"instr", 10}}))
        ' The count matches but one key differs, which gives -1; a different count on the next
        ' line also gives -1.
        Assert.Equal(-1, table.CompareTo(New Hashtable From {{"instr", 1}, {"opcode", 2}}))
        Assert.Equal(-1, table.CompareTo(New Hashtable From {{"instr", 1}}))
        Assert.Throws(Of InvalidCastException)(Function() table.CompareTo("instr"))
    End Sub

    <Fact>
    Public Sub ParseLinePadsTheFirstShortNumber()
        Dim table As New MyHashTable
        ' The line is trimmed and the tab and space collapse to one space, and the short number 1
        ' is padded to three digits.
        Assert.Equal("TSPIN 001", table.ParseLine("  TSPIN" & vbTab & " 1  "))
        ' Only the first number is padded, so 12 becomes 012 and 7 stays as it is.
        Assert.Equal("A 012 7", table.ParseLine("A 12 7"))
        ' Numbers that already have three or more digits are left unchanged.
        Assert.Equal("TSPIN 100", table.ParseLine("TSPIN 100"))
        Assert.Equal("TSPIN 1234", table.ParseLine("TSPIN 1234"))
    End Sub
End Class
