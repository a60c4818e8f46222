''' <summary>
''' Checks that VB6FixedString holds five null characters at first, pads short values with spaces,
''' and cuts long ones to its length. ValueAsciiZ pads with nulls and reads back only up to the
''' first null. It also checks that StringDictionary ignores the case of its keys.
''' </summary>
Public Class StringTypesTests

    <Fact>
    Public Sub FixedStringPadsWithSpacesAndCutsLongValues()
        Dim fs As New VB6FixedString(5)
        Assert.Equal(New String(ControlChars.NullChar, 5), fs.Value)
        fs.Value = "ab"
        Assert.Equal("ab   ", fs.Value)
        fs.Value = "abcdefg"
        Assert.Equal("abcde", CStr(fs))
        fs.ValueAsciiZ = "xy"
        Assert.Equal("xy" & New String(ControlChars.NullChar, 3), fs.Value)
        Assert.Equal("xy", fs.ValueAsciiZ)
        ' Both trailing spaces become nulls, so "ab  " of length 4 gives "ab" followed by two null
        ' characters.
        Assert.Equal("ab" & ControlChars.NullChar & ControlChars.NullChar, VB6FixedString.MakeAsciiZ("ab  ", 4))
    End Sub

    <Fact>
    Public Sub StringDictionaryIgnoresCaseOfKeys()
        Dim d As New StringDictionary(Of Integer)
        d("Alpha") = 1
        d("ALPHA") = 2
        Assert.Equal(1, d.Count)
        ' GetValue returns the stored value for any case of the key, and the given default, here
        ' -1, for a key that is missing.
        Assert.Equal(2, d.GetValue("alpha", -1))
        Assert.Equal(-1, d.GetValue("beta", -1))
    End Sub

End Class
