Public Class StartTests
    <Fact>
    Public Sub Start_WithEmptyIni_ShowsMissingServerVersionAndButtons()
        Using f As New ShownForm(Nothing, 0)
            Assert.Equal("Kein TAPI-Server angegeben.", f.Status())
            ' The version is that of the running executable (the program's own exe reads "Version 1.0").
            Assert.Matches("^Version \d+\.\d+  © 1997-2022 selnoTor software GmbH$", f.Read(Function() f.Form.lblVersion.Text))
            Assert.True(f.Read(Function() f.Form.butVerbinden.Visible AndAlso f.Form.butEinstellungen.Visible AndAlso f.Form.butBeenden.Visible))
            Assert.Equal("9297", f.Read(Function() f.Form.txtPort.Text))
        End Using
    End Sub
End Class
