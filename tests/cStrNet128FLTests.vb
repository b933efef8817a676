' Expected strings use ChrW: a Chr here would need the code page before the class registers it.
Public Class cStrNet128FLTests

    Private ReadOnly Coder As New cStrNet128FL()

    <Fact>
    Public Sub Cod128AEncodesSetA()
        Assert.Equal(ChrW(203) & "AB" & ChrW(201) & ChrW(211), Coder.Cod128A("AB"))
    End Sub

    <Fact>
    Public Sub Cod128BEncodesSetB()
        Assert.Equal(ChrW(204) & "AB" & ChrW(202) & ChrW(211), Coder.Cod128B("AB"))
    End Sub

    <Fact>
    Public Sub Cod128CEncodesDigitPairs()
        Assert.Equal(ChrW(205) & ",." & ChrW(211), Coder.Cod128C("12"))
    End Sub

    <Fact>
    Public Sub EmptyInputGivesCheckValueZero()
        Assert.Equal(ChrW(203) & ChrW(194) & ChrW(211), Coder.Cod128A(""))
    End Sub

    <Fact>
    Public Sub SwitchCharactersChangeSet()
        ' Chr(199) turns A into set C digit pairs, with a lone tail digit.
        Assert.Equal(ChrW(203) & "AB" & ChrW(199) & ",#Q" & ChrW(211), Coder.Cod128A("AB" & ChrW(199) & "123"))
        ' Chr(200) turns set C back to text, and counts as value 100.
        Assert.Equal(ChrW(205) & ",B" & ChrW(200) & "A" & ChrW(202) & ChrW(211), Coder.Cod128C("1234" & ChrW(200) & "A"))
    End Sub

    <Fact>
    Public Sub FontCharacterCountsAsItsCodeValue()
        ' Chr(202) stands for value 102.
        Assert.Equal(ChrW(203) & "A" & ChrW(202) & "?" & ChrW(211), Coder.Cod128A("A" & ChrW(202)))
    End Sub

    <Fact>
    Public Sub Cod128CPadsOddLengthWithLeadingZero()
        Assert.Equal(ChrW(205) & "!7Q" & ChrW(211), Coder.Cod128C("123"))
        ' Parity is judged after trimming: " 123" is read as 01 and 23, like "123".
        Assert.Equal(ChrW(205) & "!7Q" & ChrW(211), Coder.Cod128C(" 123"))
    End Sub

End Class
