Public Class BuildTests
    <Fact>
    Public Sub LicenceCheckRefusesAndOptionsLoadBehindIt()
        Assert.Equal(0, fiRegCheck())
        Assert.Equal(0, LicRegCheck())
        Dim shown = MsgBoxes.Answer(Sub() Assert.False(OptOutLicense()))
        Assert.Single(shown)
    End Sub
End Class
