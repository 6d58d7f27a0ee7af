Imports RenreDex

Public Class FormatTests
    <Fact>
    Public Sub MaskWithBracketsGivesInternationalNumber()
        ' The values 49, 89 and 123456 fill the mask in order, with 89 inside the brackets.
        Assert.Equal("+49 (89) 123456", GetNumberInSelectedFormat("~ZT+~CC ~(~AC~) ~CN", "49", "89", "123456", True, "", ""))
    End Sub
End Class
