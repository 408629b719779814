''' <summary>Jobs 1-4: the DTM part as the frame uses it.</summary>
Public Class CDtmTests

    <Fact>
    Public Sub CreatedByProgIdGetsInstallationPath()
        Dim l_Dtm As Object = CreateObject("pa45d001_1_00.CDtmMain")
        Assert.Equal(System.IO.Path.GetDirectoryName(GetType(pa45d001_1_00.CDtmMain).Assembly.Location), l_Dtm.InstallationPath)
    End Sub

End Class
