Imports System.IO
Imports System.Reflection

Public Class MainWindowTests

    <Fact>
    Sub StartShowsTheEmptyWindow()
        Dim app As New Slice.My.MyApplication
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        ' OnCreateMainForm and MainForm are non-public, so reflection builds the main window the
        ' way startup would, without running the application's message loop.
        GetType(Slice.My.MyApplication).GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Dim form As Slice.frmMain = GetType(Slice.My.MyApplication).GetProperty("MainForm", flags).GetValue(app)
        form.Show()

        Assert.True(form.ts.Visible And form.pic.Visible And form.grp.Visible And form.GroupBox2.Visible And form.cmdSlice.Visible)
        Assert.False(form.cmdSlice.Enabled)
        Assert.False(form.grp.Enabled)
        Assert.Equal(9, form.cboFormat.Items.Count)
        Assert.Equal("A8R8G8B8", form.cboFormat.SelectedItem)
        form.Close()
    End Sub

    <Fact>
    Sub OpenShowsThumbnailAndLargestSquare()
        Dim file As String = NewImage(1024, 768)
        Dim form As Slice.frmMain = Open(file)

        ' The thumbnail is scaled by 768 / 512 = 1.5, so a width of 1024 becomes 682.7, rounded to
        ' 683, while the position and size boxes stay in image pixels.
        Assert.Equal(New Size(683, 512), form.pic.Image.Size)
        Assert.Equal(file & " (1024x768)", form.tsFilename.Text)
        Assert.True(form.chkSquare.Checked And form.cmdSlice.Enabled And form.grp.Enabled)
        Assert.Equal("0; 0", form.txtPos.Text)
        Assert.Equal("768; 768", form.txtSize.Text)
        form.Close()
    End Sub

    <Fact>
    Sub OpenOfAFileThatIsNoImageKeepsThePicture()
        Dim file As String = NewImage(1024, 768)
        Dim notes As String = Path.Combine(Path.GetDirectoryName(file), "notes.txt")
        IO.File.WriteAllText(notes, "no image")
        ' The dialog for the unreadable file is matched by its title, the notes path, so this
        ' never answers the file dialog that Open arms at the same time.
        Dim answerOK = Sub() Answer(Sub(dlg) Button(dlg, "OK").PerformClick(), notes)

        ' Answer must be armed before each open, because the dialog is modal and blocks until its
        ' OK is clicked.
        answerOK()
        Dim form As Slice.frmMain = Open(notes)
        Assert.False(form.cmdSlice.Enabled Or form.grp.Enabled)

        Open(file, form)
        answerOK()
        Open(notes, form)
        ' A failed open after a good one keeps the earlier thumbnail, name, enabled controls and
        ' image size.
        Assert.Equal(New Size(683, 512), form.pic.Image.Size)
        Assert.Equal(file & " (1024x768)", form.tsFilename.Text)
        Assert.True(form.cmdSlice.Enabled And form.grp.Enabled)
        form.cmdSelAll.PerformClick()
        Assert.Equal("768; 768", form.txtSize.Text)
        form.Close()
    End Sub

    <Fact>
    Sub DropOpensTheFile()
        Dim file As String = NewImage(1024, 768)
        Dim form As New Slice.frmMain
        form.Show()
        Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {file}), 0, 10, 10, DragDropEffects.Copy, DragDropEffects.None)
        ' DragEnter must accept the file list with Copy before DragDrop opens it.
        Raise(form.pic, "DragEnter", drop)
        Assert.Equal(DragDropEffects.Copy, drop.Effect)
        Raise(form.pic, "DragDrop", drop)

        Assert.Equal(New Size(683, 512), form.pic.Image.Size)
        Assert.Equal(file & " (1024x768)", form.tsFilename.Text)
        Assert.Equal("768; 768", form.txtSize.Text)
        form.Close()
    End Sub

    <Fact>
    Sub MouseDrawsMovesAndResizesAFreeSelection()
        Dim form As Slice.frmMain = Open(NewImage(512, 512))
        form.chkSquare.Checked = False

        Drag(form, MouseButtons.Left, New Point(100, 100), New Point(300, 200))
        ' With the square off, the drag's corners give 200 × 100 as they are, and at 512 pixels
        ' the thumbnail's scale is 1.
        Assert.Equal(New Rectangle(100, 100, 200, 100), Selection(form))

        ' A right drag moves the selection, kept inside the picture.
        Drag(form, MouseButtons.Right, New Point(150, 150), New Point(170, 160), New Point(1000, 160))
        ' The first move shifts the selection by 20, 10 to 120, 110. The second adds 830 to x,
        ' which is clamped to 512 − 200 = 312.
        Assert.Equal(New Rectangle(312, 110, 200, 100), Selection(form))
        Assert.Equal("312; 110", form.txtPos.Text)

        ' The bottom-right handle dragged past the top-left corner flips the selection; the
        ' handle under the mouse is then the top-left one.
        Drag(form, MouseButtons.Left, New Point(512, 210), New Point(212, 60), New Point(162, 40))
        ' Pressing at 512, 210 grabs the corner at 312 + 200, 110 + 100. At 212, 60 the box spans
        ' −100 × −50, and the last move takes its new top-left corner to 162, 40 against the fixed
        ' corner at 312, 110, which gives 150 × 70.
        Assert.Equal(New Rectangle(162, 40, 150, 70), Selection(form))
        Assert.Equal("150; 70", form.txtSize.Text)
        form.Close()
    End Sub

    <Fact>
    Sub MouseKeepsASquareSelectionSquare()
        Dim form As Slice.frmMain = Open(NewImage(512, 512))

        Drag(form, MouseButtons.Left, New Point(10, 10), New Point(110, 60))
        ' Square mode takes the dragged height as the side: 60 − 10 = 50 here, and 200 − 10 = 190
        ' on the next drag, whatever the width.
        Assert.Equal(New Rectangle(10, 10, 50, 50), Selection(form))

        Drag(form, MouseButtons.Left, New Point(60, 60), New Point(100, 200))
        Assert.Equal(New Rectangle(10, 10, 190, 190), Selection(form))
        form.Close()
    End Sub

    <Fact>
    Sub SelectAllTakesTheSquareOrTheWholePicture()
        Dim form As Slice.frmMain = Open(NewImage(1024, 768))
        Drag(form, MouseButtons.Left, New Point(10, 10), New Point(110, 60))

        form.cmdSelAll.PerformClick()
        ' In square mode Select All takes the thumbnail's shorter side, 512. Without it, it takes
        ' the whole 683 × 512 thumbnail, shown as 1024 × 768 image pixels.
        Assert.Equal(New Rectangle(0, 0, 512, 512), Selection(form))

        form.chkSquare.Checked = False
        form.cmdSelAll.PerformClick()
        Assert.Equal(New Rectangle(0, 0, 683, 512), Selection(form))
        Assert.Equal("1024; 768", form.txtSize.Text)
        form.Close()
    End Sub

    <Fact>
    Sub GridFollowsTheTileCount()
        Dim form As Slice.frmMain = Open(NewImage(512, 512))
        ' Red pixels down the column of the first 8x8 line, which is no 4x4 line.
        Dim redAt64 = Function() As Integer
                          Using bmp As New Bitmap(512, 512)
                              form.pic.DrawToBitmap(bmp, New Rectangle(0, 0, 512, 512))
                              Return Enumerable.Range(0, 512).Count(Function(y) bmp.GetPixel(64, y).ToArgb() = Color.Red.ToArgb())
                          End Using
                      End Function
        ' The default 8 × 8 grid puts a line at 512 / 8 = 64. The 4 × 4 grid's lines fall at 128,
        ' which leaves at most a few red pixels in that column.
        Assert.InRange(redAt64(), 100, 512)

        form.rdo4x4.PerformClick()
        Assert.InRange(redAt64(), 0, 8)

        form.rdo8x8.PerformClick()
        Assert.InRange(redAt64(), 100, 512)
        form.Close()
    End Sub

    <Fact>
    Sub TypedPositionAndSizeMoveTheSelection()
        ' At 1024 pixels the thumbnail's scale is 2.
        Dim form As Slice.frmMain = Open(NewImage(1024, 1024))
        Dim type = Sub(box As TextBox, text As String)
                       box.Text = text
                       ' Setting the text is followed by a KeyUp, as typing would give; which key
                       ' it is does not matter to these checks.
                       Raise(box, "KeyUp", New KeyEventArgs(Keys.D0))
                   End Sub

        type(form.txtSize, "400; 200")
        type(form.txtPos, "200; 100")
        ' Typed values are image pixels halved to thumbnail pixels, so "400; 200" becomes 200 ×
        ' 100 and "200; 100" becomes 100, 50.
        Assert.Equal(New Rectangle(100, 50, 200, 100), Selection(form))

        ' Past the right edge the selection shrinks to stay inside the picture.
        type(form.txtPos, "900; 100")
        ' 900 / 2 = 450, so the width shrinks to 512 − 450 = 62, which is shown in image pixels as
        ' 124.
        Assert.Equal(New Rectangle(450, 50, 62, 100), Selection(form))
        Assert.Equal("124; 200", form.txtSize.Text)

        type(form.txtPos, "300")
        type(form.txtSize, "10 10")
        ' Neither "300" nor "10 10" has the two numbers and semicolon that the boxes show, and the
        ' selection stays as it was.
        Assert.Equal(New Rectangle(450, 50, 62, 100), Selection(form))
        form.Close()
    End Sub
End Class
