''' <summary>
''' Every test changes the shared Data and Encoding fields, so they all live in this one class,
''' which xunit runs one test at a time, and Dispose puts both fields back after each test.
''' </summary>
Public Class StringTableTests
    Implements IDisposable

    Private ReadOnly savedData As Byte() = StringTable.Data
    Private ReadOnly savedEncoding As Encoding = StringTable.Encoding

    Public Sub Dispose() Implements IDisposable.Dispose
        StringTable.Data = savedData
        StringTable.Encoding = savedEncoding
    End Sub

    ''' <summary>Text of the given number of characters, each character unique to its place.</summary>
    Private Shared Function UniqueText(length As Integer) As String
        Return New String(Enumerable.Range(&H100, length).Select(Function(code) ChrW(code)).ToArray())
    End Function

    <Fact>
    Public Sub EachAccessorReturnsTheTextOfItsNamedByteWindow()
        Dim text = UniqueText(savedData.Length \ 2)
        StringTable.Data = Encoding.Unicode.GetBytes(text)
        Dim accessors = GetType(StringTable).GetMethods(BindingFlags.Static Or BindingFlags.NonPublic).
            Where(Function(method) method.Name.StartsWith("TextAt")).ToList()
        Assert.NotEmpty(accessors)
        For Each accessor In accessors
            Dim window = Regex.Match(accessor.Name, "^TextAt(\d+)Len(\d+)$")
            Dim offset = CInt(window.Groups(1).Value)
            Dim count = CInt(window.Groups(2).Value)
            Assert.Equal(text.Substring(offset \ 2, count \ 2), CStr(accessor.Invoke(Nothing, Nothing)))
        Next
    End Sub

    <Fact>
    Public Sub AccessorsDecodeWithTheEncodingHeldAtCallTime()
        StringTable.Data = Encoding.Unicode.GetBytes(UniqueText(6))
        Dim first = StringTable.TextAt0Len12()
        StringTable.Encoding = Encoding.BigEndianUnicode
        Assert.Equal(Encoding.BigEndianUnicode.GetString(StringTable.Data, 0, 12), StringTable.TextAt0Len12())
        Assert.NotEqual(first, StringTable.TextAt0Len12())
        StringTable.Encoding = savedEncoding
        Assert.Equal(first, StringTable.TextAt0Len12())
    End Sub

    <Fact>
    Public Sub AWindowPastTheEndOfDataThrowsOnlyWhenItsAccessorIsCalled()
        Dim text = UniqueText(6)
        StringTable.Data = Encoding.Unicode.GetBytes(text)
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() StringTable.TextAt12Len12())
        Assert.Equal(text, StringTable.TextAt0Len12())
    End Sub
End Class
