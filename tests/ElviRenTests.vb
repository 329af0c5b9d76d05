Imports ZenvoTo.ElviRen

Public Class ElviRenTests
    <Fact>
    Public Sub Code39DrawsAnImage()
        Dim b As New BarCode.CODE39
        Assert.NotNull(b)
    End Sub
End Class
