''' <summary>
''' Exercises Hirakana.IsMatch, which reports through its last two ByRef arguments and may shorten
''' the text it receives. The tests pin the codes: 0 for a full match, 1 when within mode keeps only
''' the leading matching run, 4410 for a disallowed character, 4411 for a bad extra condition and
''' 4400 to 4404 for bad parameters.
''' </summary>
Public Class HirakanaTests
    Private ReadOnly hk As New Hirakana()
    ''' <summary>
    ''' Shared by all tests and overwritten on each call, so an assertion reads only the latest
    ''' call's outcome.
    ''' </summary>
    Private r As Integer
    Private m As String

    <Fact>
    Public Sub FixedLengthAcceptsPatternAndRejectsOtherCharacters()
        hk.IsMatch(0, "あいう", "", 0, 3, r, m)
        Assert.Equal(0, r)
        Assert.Equal("正常", m)
        hk.IsMatch(0, "あいa", "", 0, 3, r, m)
        Assert.Equal(4410, r)
    End Sub

    <Fact>
    Public Sub WithinMaximumHandsBackTheMatchingRunWithCode1()
        Dim text As String = "あいうabc"
        ' The text variable is passed ByRef, so after the call it holds just the leading hiragana
        ' run.
        hk.IsMatch(0, text, "", 1, 10, r, m)
        Assert.Equal(1, r)
        Assert.Equal("あいう", text)
    End Sub

    <Fact>
    Public Sub ExtraConditionLetsItsCharactersThrough()
        hk.IsMatch(0, "あい12", "", 0, 0, r, m)
        Assert.Equal(4410, r)
        hk.IsMatch(0, "あい12", "0-9", 0, 0, r, m)
        Assert.Equal(0, r)
    End Sub

    <Fact>
    Public Sub ParameterErrorsAreReported()
        hk.IsMatch(15, "あ", "", 0, 0, r, m)
        Assert.Equal(4404, r)
        hk.IsMatch(-1, "あ", "", 0, 0, r, m)
        Assert.Equal(4404, r)
        hk.IsMatch(0, "", "", 0, 0, r, m)
        Assert.Equal(4400, r)
        hk.IsMatch(0, Nothing, "", 0, 0, r, m)
        Assert.Equal(4400, r)
        hk.IsMatch(0, "あいう", "", 2, 0, r, m)
        Assert.Equal(4401, r)
        ' Fixed mode with maximum 5 rejects a three-character text.
        hk.IsMatch(0, "あいう", "", 0, 5, r, m)
        Assert.Equal(4402, r)
        ' Within mode rejects a text longer than maximum 2.
        hk.IsMatch(0, "あいう", "", 1, 2, r, m)
        Assert.Equal(4403, r)
        ' A range whose start comes after its end gets its own code.
        hk.IsMatch(0, "あいう", "z-a", 0, 0, r, m)
        Assert.Equal(4411, r)
    End Sub

    <Fact>
    Public Sub VersionIsReported()
        Assert.Equal("Version: 1.0", hk.Version())
    End Sub

    <Fact>
    Public Sub OneCharacterWithinALargerMaximumMatches()
        hk.IsMatch(0, "あ", "", 1, 5, r, m)
        Assert.Equal(0, r)
    End Sub

    <Fact>
    Public Sub EachCallStartsFromZero()
        hk.IsMatch(0, "abc", "", 0, 0, r, m)
        Assert.Equal(4410, r)
        hk.IsMatch(0, "あいう", "", 0, 0, r, m)
        Assert.Equal(0, r)
    End Sub

    <Fact>
    Public Sub CombinedPatternsTakeExactlyTheirKinds()
        ' Kinds: 0 hiragana, 1 katakana, 2 full-width symbols, 3 kanji; patterns 4 to 14 in order.
        Dim kinds() As String = {"01", "02", "03", "12", "13", "23", "012", "013", "023", "123", "0123"}
        Dim samples() As String = {"あ", "ア", "！", "漢"}
        For p As Integer = 4 To 14
            For k As Integer = 0 To 3
                hk.IsMatch(p, samples(k), "", 0, 0, r, m)
                ' For example, pattern 5 maps to "02", so "！" (k=2) must give 0 and "ア" (k=1) must
                ' give 4410.
                Assert.True(If(kinds(p - 4).Contains(k.ToString()), 0, 4410) = r, "pattern " & p & " kind " & k)
            Next
        Next
    End Sub
End Class
