''' <summary>
''' This class provide a Hashtable with a comparison method.
''' </summary>
Public Class MyHashTable
    Inherits Hashtable
    Implements IComparable


    ''' <summary>
    ''' Compare method
    ''' </summary>
    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' The cast throws InvalidCastException if obj is not a Hashtable; a MyHashTable qualifies
        ' because it inherits Hashtable.
        Dim otherHashtable As Hashtable = CType(obj, Hashtable)
        ' Any mismatch yields -1, never 1, so the result tells equal from unequal but does not
        ' order tables.
        If otherHashtable.Count <> Me.Count Then Return -1

        Dim item As System.Collections.DictionaryEntry
        For Each item In Me
            ' Only keys are checked, so two tables with the same count and the same keys return 0
            ' even when their values differ.
            If Not otherHashtable.Contains(item.Key) Then Return -1
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Formats a line of text. e.g. transform 'TSPIN 1' in 'TSPIN 001'
    ''' </summary>
    Public Function ParseLine(ByVal Text As String) As String
        Dim spacesPattern As String = "\s{1,}"
        Dim digitsPattern As String = "\d{1,3}"
        Dim r As New System.Text.RegularExpressions.Regex(digitsPattern)
        Dim m As System.Text.RegularExpressions.Match
        ' Whitespace runs collapse to one space and the ends are trimmed, so 'TSPIN   1 ' becomes
        ' 'TSPIN 1' before padding.
        Dim result As String = System.Text.RegularExpressions.Regex.Replace(Text, spacesPattern, " ")
        result = result.Trim(" "c)
        ' Only the first run of up to three digits is padded to three. For 'TSPIN 1', '00' goes in
        ' at index 6, giving 'TSPIN 001'. In 'TSPIN 1234' the match is '123', so the line is
        ' returned unchanged.
        m = r.Match(result)
        If m.Success Then
            If m.Length = 1 Then
                Return result.Insert(m.Index, "00")
            ElseIf m.Length = 2 Then
                Return result.Insert(m.Index, "0")
            Else
                Return result
            End If
        Else
            Return result
        End If
    End Function
End Class
