''' <summary>
''' Opens the main window and clicks Help. It checks that exactly one about box shows the product
''' name and version, then that OK closes it.
''' </summary>
Public Class AboutBoxTests

    <Fact>
    Sub HelpShowsTheAboutBox()
        Dim form As New Slice.frmMain
        form.Show()
        form.tsHelp.PerformClick()

        Dim about As Slice.AboutBox = Application.OpenForms.OfType(Of Slice.AboutBox)().Single()
        Assert.Equal("Slice", about.lblProductName.Text)
        Assert.Equal("Version 1.0.0.0", about.lblVersion.Text)

        about.cmdOK.PerformClick()
        Assert.Empty(Application.OpenForms.OfType(Of Slice.AboutBox)())
        form.Close()
    End Sub
End Class
