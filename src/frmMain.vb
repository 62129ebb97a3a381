' Loads an image, shows a copy scaled to 512 pixels high, lets the user set a selection on that
' preview with the mouse or by typing, and saves the selection as a count×count grid of 512×512
' tiles through the Direct3D texture loader. The selection, sel_rect, is kept in preview pixels.
' pic_scale converts it to source pixels for the text boxes and for Slice. MakeThumbnail must run
' first, because it sets pic_scale and pic.Image, which the mouse, paint and slice code all read.
' The mouse handlers share btndown, resizing, resize_corner and mouse_oldpos, and CheckSelection
' turns a selection dragged inside out back into positive width and height.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing.Drawing2D
Imports Microsoft.DirectX.Direct3D

Public Class frmMain
    ''' <summary>
    ''' Path of the last opened or dropped file; Slice starts its folder dialog in this file's
    ''' parent folder.
    ''' </summary>
    Dim filename As String
    ''' <summary>
    ''' Full-resolution image that tiles are cut from; the picture box shows only a scaled copy.
    ''' </summary>
    Dim source_img As Image

    ''' <summary>
    ''' Mouse position at the previous event of a right-button move, so each move adds only the
    ''' change since then.
    ''' </summary>
    Dim mouse_oldpos As Point
    ''' <summary>
    ''' Selection in preview pixels, not source pixels. Width or height can be negative during a
    ''' drag until CheckSelection normalises them.
    ''' </summary>
    Dim sel_rect As Rectangle

    ''' <summary>
    ''' Tiles per side, 4 or 8 from the radio buttons: Paint draws count−1 inner lines per axis and
    ''' Slice writes count×count files.
    ''' </summary>
    Dim count As Integer
    ''' <summary>
    ''' btndown lasts from MouseDown to MouseUp; resizing marks a corner drag and is also cleared
    ''' when the pointer leaves the picture box.
    ''' </summary>
    Dim btndown As Boolean, resizing As Boolean
    ''' <summary>
    ''' Corner being dragged: 1 top-left, 2 top-right, 3 bottom-right, 4 bottom-left, as
    ''' IsWithinResizeArea assigns them.
    ''' </summary>
    Dim resize_corner As Byte

    ''' <summary>
    ''' Source pixels per preview pixel on each axis. Example: a 2048×1024 source gives a 1024×512
    ''' preview and a scale of (2, 2).
    ''' </summary>
    Dim pic_scale As PointF
    Dim pic_size As Size
    Dim pic_aspect As Single

    ''' <summary>
    ''' The slice button and options are enabled before loading; MakeThumbnail disables them again
    ''' on failure only when no earlier image is loaded.
    ''' </summary>
    Private Sub tsOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsOpen.Click
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            cmdSlice.Enabled = True
            grp.Enabled = True
            sel_rect = Rectangle.Empty

            filename = ofd.FileName
            If filename = "" Then Exit Sub
            MakeThumbnail()
        End If
    End Sub

    ''' <summary>
    ''' Builds the preview and the starting selection, resizes the form and fills the text boxes. It
    ''' sets pic_scale, which every preview-to-source conversion needs.
    ''' </summary>
    Public Sub MakeThumbnail()
        ' Image.FromFile keeps its file open until the image is disposed. pic.Image below is a
        ' separate scaled copy and is disposed on its own. The previous image is disposed only
        ' once the new one has loaded; a file that is no image leaves it in place.
        Dim new_img As Image
        Try
            new_img = Image.FromFile(filename, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, filename, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Slicing stays possible only when an earlier image is still loaded.
            cmdSlice.Enabled = Not source_img Is Nothing
            grp.Enabled = cmdSlice.Enabled
            Exit Sub
        End Try
        If Not source_img Is Nothing Then source_img.Dispose()

        source_img = new_img

        ' AutoSize makes the picture box take the preview's size, which SetSize then reads.
        pic.SizeMode = PictureBoxSizeMode.AutoSize
        If Not pic.Image Is Nothing Then pic.Image.Dispose()

        ' Height is fixed at 512 and width follows the aspect ratio. Example: a 3000×1500 source
        ' gives aspect 2, scale.Y 1500/512 ≈ 2.93, width 1024 and scale.X 3000/1024 ≈ 2.93.
        pic_size.Height = 512
        pic_aspect = source_img.Width / source_img.Height
        pic_scale.Y = source_img.Height / pic_size.Height
        pic_size.Width = pic_aspect * pic_size.Height
        pic_scale.X = source_img.Width / pic_size.Width

        pic.Image = New Bitmap(source_img, pic_size)
        ' The selection starts as the whole preview. In square mode the longer side shrinks to the
        ' shorter one, so 1024×512 becomes 512×512.
        sel_rect.Location = New Point(0, 0)
        sel_rect.Size = pic.Image.Size
        If chkSquare.Checked Then
            If pic.Image.Width > pic.Image.Height Then
                sel_rect.Width = pic.Image.Height
            Else
                sel_rect.Height = pic.Image.Width
            End If
        End If

        ' Called after pic.Image is set, so that the auto-sized picture box already has the new
        ' dimensions.
        SetSize()
        tsFilename.Text = filename & " (" & source_img.Width & "x" & source_img.Height & ")"
        UpdatePos()
    End Sub

    ''' <summary>
    ''' Fits the client area around the picture box with 24 pixels of width and 120 of height added,
    ''' keeping client width between 430 and 800. A 1024-wide preview gives w 1048, so the form is
    ''' 820×652; a 256-wide preview gives width 450.
    ''' </summary>
    Public Sub SetSize()
        Dim w, h As Integer
        w = pic.Width + 24
        h = pic.Height + 120
        If w <= 800 And w >= 430 Then
            Me.ClientSize = New Size(w, h)
        ElseIf w > 800 Then
            Me.ClientSize = New Size(820, pic.Height + 120 + 20)
        ElseIf w < 430 Then
            Me.ClientSize = New Size(450, pic.Height + 120)
        End If
        Me.CenterToScreen()
    End Sub

    Private Sub pic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseDown
        ' btndown is set before the image check, so it is raised even with nothing loaded.
        btndown = True
        If pic.Image Is Nothing Then Exit Sub
        ' A press within 8 pixels of a corner starts a corner drag, and IsWithinResizeArea writes
        ' the corner into resize_corner. Only left-button moves act on that drag.
        If IsWithinResizeArea(e.Location, resize_corner) Then
            resizing = True
        Else
            resizing = False

            If e.Button = Windows.Forms.MouseButtons.Right Then
                Me.Cursor = Cursors.SizeAll
                mouse_oldpos = e.Location
            End If

            ' A left press elsewhere starts a new, empty selection at the pointer. It is treated
            ' as a drag of corner 3, so MouseMove's bottom-right branch grows it.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Me.Cursor = Cursors.Default
                mouse_oldpos = e.Location
                sel_rect.Location = mouse_oldpos
                sel_rect.Size = New Size(0, 0)
                resizing = True
                resize_corner = 3
                UpdatePos()
                pic.Refresh()
            End If
        End If
    End Sub

    Private Sub pic_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic.MouseLeave
        ' btndown stays set until MouseUp, so moving back in with the button held goes through the
        ' non-resizing branches of MouseMove.
        resizing = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub pic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseMove
        If pic.Image Is Nothing Then Exit Sub

        If btndown And Not resizing Then
            ' Right drag moves the whole selection by the change since the last event. It is then
            ' pushed back so its edges stay within the preview.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                sel_rect.Location = sel_rect.Location + (e.Location - mouse_oldpos)
                If sel_rect.X < 0 Then sel_rect.X = 0
                If sel_rect.Y < 0 Then sel_rect.Y = 0
                If sel_rect.X + sel_rect.Width > pic.Image.Width Then sel_rect.X = pic.Image.Width - sel_rect.Width
                If sel_rect.Y + sel_rect.Height > pic.Image.Height Then sel_rect.Y = pic.Image.Height - sel_rect.Height

                UpdatePos()
                pic.Refresh()
                mouse_oldpos = e.Location
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

                ' Left drag with no corner drag active, as after the pointer left and returned:
                ' the top-left stays put and the size follows the mouse. In square mode width
                ' copies height. Right and bottom overflow is then cut to the preview edge, and
                ' square mode equalises the sides again.
                sel_rect.Size = e.Location - sel_rect.Location
                If chkSquare.Checked Then sel_rect.Width = sel_rect.Height
                If sel_rect.X + sel_rect.Width > pic.Image.Width Then
                    sel_rect.Width = pic.Image.Width - sel_rect.X
                    If chkSquare.Checked Then sel_rect.Height = sel_rect.Width
                End If

                If sel_rect.Y + sel_rect.Height > pic.Image.Height Then
                    sel_rect.Height = pic.Image.Height - sel_rect.Y
                    If chkSquare.Checked Then sel_rect.Width = sel_rect.Height
                End If

                UpdatePos()
                pic.Refresh()
            End If

        ElseIf btndown And resizing Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' The top-left follows the mouse while the bottom-right corner, orig, stays fixed.
                ' In square mode X moves so the right edge stays at orig.X. Example: orig
                ' (300,200) and mouse (100,120) give 200×80; square mode makes it 80×80 at X 220.
                If resize_corner = 1 Then
                    Dim orig As Point = sel_rect.Location + sel_rect.Size
                    sel_rect.Size = orig - e.Location
                    sel_rect.Location = e.Location

                    If chkSquare.Checked Then
                        sel_rect.Width = sel_rect.Height
                        sel_rect.X = orig.X - sel_rect.Height
                    End If

                    ' Past the left edge, width becomes orig.X. Square mode then recomputes Y so
                    ' the bottom edge stays at orig.Y, and likewise for the top edge below.
                    If sel_rect.X < 0 Then
                        sel_rect.X = 0
                        sel_rect.Width = orig.X
                        If chkSquare.Checked Then
                            sel_rect.Y = orig.Y - sel_rect.Width
                            sel_rect.Height = sel_rect.Width
                        End If
                    End If

                    If sel_rect.Y < 0 Then
                        sel_rect.Y = 0
                        sel_rect.Height = orig.Y
                        If chkSquare.Checked Then
                            sel_rect.X = orig.X - sel_rect.Height
                            sel_rect.Width = sel_rect.Height
                        End If
                    End If

                ElseIf resize_corner = 2 Then
                    ' The bottom-left corner stays fixed while the top and right edges follow the
                    ' mouse.
                    Dim bottomleft As Point = sel_rect.Location + New Point(0, sel_rect.Height)

                    ' Width is measured from the unchanged left edge and height from the fixed
                    ' bottom edge. The top edge follows the mouse.
                    sel_rect.Width = e.X - bottomleft.X
                    sel_rect.Height = bottomleft.Y - e.Y
                    sel_rect.Y = e.Y

                    If chkSquare.Checked Then sel_rect.Width = sel_rect.Height
                    ' bottomleft.X equals sel_rect.X here, so the right overflow is cut at the
                    ' preview edge.
                    If sel_rect.X + sel_rect.Width > pic.Image.Width Then
                        sel_rect.Width = pic.Image.Width - bottomleft.X
                        If chkSquare.Checked Then
                            sel_rect.Y = bottomleft.Y - sel_rect.Width
                            sel_rect.Height = sel_rect.Width
                        End If
                    End If

                    If sel_rect.Y < 0 Then
                        sel_rect.Y = 0
                        sel_rect.Height = bottomleft.Y
                        If chkSquare.Checked Then sel_rect.Width = sel_rect.Height
                    End If

                ElseIf resize_corner = 3 Then
                    ' Same rule as the plain left drag above: the top-left is fixed and width and
                    ' height follow the mouse.
                    sel_rect.Size = e.Location - sel_rect.Location
                    If chkSquare.Checked Then sel_rect.Width = sel_rect.Height
                    If sel_rect.X + sel_rect.Width > pic.Image.Width Then
                        sel_rect.Width = pic.Image.Width - sel_rect.X
                        If chkSquare.Checked Then sel_rect.Height = sel_rect.Width
                    End If

                    If sel_rect.Y + sel_rect.Height > pic.Image.Height Then
                        sel_rect.Height = pic.Image.Height - sel_rect.Y
                        If chkSquare.Checked Then sel_rect.Width = sel_rect.Height
                    End If

                ElseIf resize_corner = 4 Then
                    Dim topleft As Point = sel_rect.Location
                    ' The top-right corner is fixed. Width comes from its X minus the mouse X,
                    ' height from the mouse Y minus the top, and the left edge follows the mouse.
                    Dim topright As Point = topleft + New Point(sel_rect.Width, 0)

                    sel_rect.Width = topright.X - e.X
                    sel_rect.Height = e.Y - topright.Y
                    sel_rect.X = e.X

                    If chkSquare.Checked Then
                        ' In square mode the left edge is set so the right edge stays at
                        ' topright.X.
                        sel_rect.X = topright.X - sel_rect.Height
                        sel_rect.Width = sel_rect.Height
                    End If

                    If sel_rect.X < 0 Then
                        sel_rect.X = 0
                        sel_rect.Width = topright.X
                        If chkSquare.Checked Then sel_rect.Height = sel_rect.Width
                    End If

                    If sel_rect.Y + sel_rect.Height > pic.Image.Height Then
                        sel_rect.Height = pic.Image.Height - topright.Y
                        If chkSquare.Checked Then
                            sel_rect.X = topright.X - sel_rect.Height
                            sel_rect.Width = sel_rect.Height
                        End If
                    End If

                End If

                UpdatePos()
                pic.Refresh()
            End If
        End If

        ' Runs after every move, so dragging past the fixed corner flips the rectangle and
        ' renumbers resize_corner. The drag then continues from the mirrored corner.
        CheckSelection()
        ' Hover check only: the literal Nothing passed to the ByRef parameter makes the assigned
        ' corner go to a temporary, so only the cursor changes.
        If Not resizing And Not e.Button = Windows.Forms.MouseButtons.Right Then
            IsWithinResizeArea(e.Location, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' A negative width is folded by moving X left by that amount. Example: X 300, width −50
    ''' becomes X 250, width 50. A horizontal flip swaps corners 1↔2 and 3↔4, and a vertical flip
    ''' swaps 1↔4 and 2↔3, to match IsWithinResizeArea's numbering.
    ''' </summary>
    Public Sub CheckSelection()
        If sel_rect.Width < 0 Or sel_rect.Height < 0 Then
            If sel_rect.Width < 0 Then
                sel_rect.X += sel_rect.Width
                sel_rect.Width = Math.Abs(sel_rect.Width)
                If resize_corner = 1 Then
                    resize_corner = 2
                ElseIf resize_corner = 2 Then
                    resize_corner = 1
                ElseIf resize_corner = 4 Then
                    resize_corner = 3
                ElseIf resize_corner = 3 Then
                    resize_corner = 4
                End If
            End If
            If sel_rect.Height < 0 Then
                sel_rect.Y += sel_rect.Height
                sel_rect.Height = Math.Abs(sel_rect.Height)
                If resize_corner = 1 Then
                    resize_corner = 4
                ElseIf resize_corner = 4 Then
                    resize_corner = 1
                ElseIf resize_corner = 2 Then
                    resize_corner = 3
                ElseIf resize_corner = 3 Then
                    resize_corner = 2
                End If
            End If
        End If
    End Sub

    Private Sub pic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseUp
        ' Flags are cleared before the image check, so a release always ends a move or drag.
        Me.Cursor = Cursors.Default
        btndown = False
        resizing = False
        If pic.Image Is Nothing Then Exit Sub
        CheckSelection()
        pic.Refresh()
    End Sub

    ''' <summary>
    ''' Corners are tested bottom-right, top-left, top-right, bottom-left, and the first within
    ''' range wins. On a tiny selection whose corners overlap, bottom-right takes precedence.
    ''' </summary>
    Public Function IsWithinResizeArea(ByVal pt As Point, Optional ByRef ret As Byte = Nothing) As Boolean
        ' Bottom right
        If IsWithinArea(pt, sel_rect.Location + sel_rect.Size) Then
            ret = 3
            Me.Cursor = Cursors.SizeNWSE
            Return True
        End If

        ' Top left
        If IsWithinArea(pt, sel_rect.Location) Then
            ret = 1
            Me.Cursor = Cursors.SizeNWSE
            Return True
        End If

        ' Top right
        If IsWithinArea(pt, sel_rect.Location + New Point(sel_rect.Width, 0)) Then
            ret = 2
            Me.Cursor = Cursors.SizeNESW
            Return True
        End If

        ' Bottom left
        If IsWithinArea(pt, sel_rect.Location + New Point(0, sel_rect.Height)) Then
            ret = 4
            Me.Cursor = Cursors.SizeNESW
            Return True
        End If

        ' The reset runs only when the cursor is not already default. Otherwise the function
        ' returns False with ret unchanged, so resize_corner keeps its previous value.
        If Not Me.Cursor = Cursors.Default Then
            ret = 0
            Me.Cursor = Cursors.Default
            Return False
        End If
    End Function

    Public Function IsWithinArea(ByVal loc As Point, ByVal pt As Point) As Boolean
        ' The hit area is a 17×17 square centred on pt, with 8 pixels each way, edges included.
        If Math.Abs(loc.X - pt.X) <= 8 And Math.Abs(loc.Y - pt.Y) <= 8 Then Return True
        Return False
    End Function

    Private Sub pic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic.Paint
        If pic.Image Is Nothing Then Exit Sub

        ' The selection is drawn as a red dashed outline.
        Dim p As New Pen(Color.Red)
        p.DashStyle = DashStyle.Dash

        e.Graphics.DrawRectangle(p, sel_rect)

        For num As Integer = 1 To count - 1
            e.Graphics.DrawLine(p, CSng(sel_rect.X + ((num * sel_rect.Width) / count)), sel_rect.Y, CSng(sel_rect.X + ((num * sel_rect.Width) / count)), sel_rect.Y + sel_rect.Height)
            e.Graphics.DrawLine(p, sel_rect.X, CSng(sel_rect.Y + ((num * sel_rect.Height) / count)), sel_rect.X + sel_rect.Width, CSng(sel_rect.Y + ((num * sel_rect.Height) / count)))
            ' The yellow 5×5 corner handles are filled inside the loop, so they are redrawn once
            ' per grid line with the same result.
            e.Graphics.FillRectangle(Brushes.Yellow, sel_rect.X - 2, sel_rect.Y - 2, 5, 5)
            e.Graphics.FillRectangle(Brushes.Yellow, sel_rect.X + sel_rect.Width - 2, sel_rect.Y - 2, 5, 5)
            e.Graphics.FillRectangle(Brushes.Yellow, sel_rect.X - 2, sel_rect.Y + sel_rect.Height - 2, 5, 5)
            e.Graphics.FillRectangle(Brushes.Yellow, sel_rect.X + sel_rect.Width - 2, sel_rect.Y + sel_rect.Height - 2, 5, 5)
        Next

        p.Dispose()
    End Sub

    Public Sub UpdatePos()
        ' The text boxes show the selection in source pixels. Each Single product becomes an
        ' Integer Point coordinate; with scale 2.93, X 100 shows as 293.
        txtPos.Text = P2T(New Point(pic_scale.X * sel_rect.X, pic_scale.Y * sel_rect.Y))
        txtSize.Text = P2T(New Point(pic_scale.X * sel_rect.Width, pic_scale.Y * sel_rect.Height))
    End Sub

    Public Function P2T(ByVal p As Point) As String
        ' Writes "x; y"; the two KeyUp handlers read this back by splitting at the first
        ' semicolon.
        Return p.X & "; " & p.Y
    End Function

    ''' <summary>
    ''' Converts a preview rectangle to source pixels, rounding each scaled value to an Integer on
    ''' its own.
    ''' </summary>
    Public Function pic2src(ByVal r As Rectangle) As Rectangle
        Dim sx, sy, ex, ey As Integer
        sx = pic_scale.X * r.X
        sy = pic_scale.Y * r.Y
        ex = pic_scale.X * r.Width
        ey = pic_scale.Y * r.Height

        Return New Rectangle(sx, sy, ex, ey)
    End Function

    ''' <summary>
    ''' Size-only form, used for the tile size in Slice.
    ''' </summary>
    Public Function pic2src(ByVal sz As Size) As Size
        Dim ex, ey As Integer
        ex = pic_scale.X * sz.Width
        ey = pic_scale.Y * sz.Height

        Return New Size(ex, ey)
    End Function

    Private Sub cmdSlice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSlice.Click
        Slice()
    End Sub

    Public Sub Slice()
        folder.RootFolder = Environment.SpecialFolder.Desktop
        ' The folder dialog starts in the folder holding the loaded image.
        folder.SelectedPath = My.Computer.FileSystem.GetParentPath(filename)
        If folder.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim p As String = folder.SelectedPath
            Me.Cursor = Cursors.WaitCursor

            Dim gr As Graphics
            Dim img As Bitmap
            Dim rec As Rectangle
            ' The tile size is the selection divided by count, rounded to whole preview pixels,
            ' then scaled to source pixels. Example: a 512-pixel selection with count 4 gives 128
            ' preview pixels, which is 256 source pixels at scale 2. Tiles are laid out in steps
            ' of this rounded size.
            Dim size_new As Size = New Size(sel_rect.Width / count, sel_rect.Height / count)

            size_new = pic2src(size_new)
            Dim selection_rect As Rectangle = pic2src(sel_rect)
            rec.Location = selection_rect.Location
            rec.Size = size_new

            ' Defaults for when no format item matches.
            Dim file_format As ImageFileFormat = ImageFileFormat.Bmp
            Dim texture_format As Format = Format.A8R8G8B8
            Dim ext$ = ".bmp"
            Dim msTile As New MemoryStream

            ' One 512×512 bitmap and its Graphics are reused for every tile and cleared to black
            ' before each one.
            img = New Bitmap(512, 512, PixelFormat.Format24bppRgb)
            gr = Graphics.FromImage(img)
            ' Each tile is drawn into a rectangle of its own size, so no resolution ratio applies (a
            ' new Bitmap has none under Mono). The transform stretches one tile of size_new source
            ' pixels onto 512×512. Example: a 128-pixel tile is scaled by 4.
            gr.ScaleTransform(512 / size_new.Width, 512 / size_new.Height)
            gr.InterpolationMode = InterpolationMode.HighQualityBicubic

            ' These strings must match the items added in frmMain_Load. Bitmap and Jpeg still go
            ' through an R8G8B8 texture; only the saved file type differs. If nothing matches, the
            ' initial file_format, texture_format and ".bmp" stay.
            Select Case cboFormat.SelectedItem
                Case "Bitmap"
                    file_format = ImageFileFormat.Bmp
                    texture_format = Format.R8G8B8
                    ext = ".bmp"
                Case "Jpeg"
                    file_format = ImageFileFormat.Jpg
                    texture_format = Format.R8G8B8
                    ext = ".jpg"
                Case "R8G8B8"
                    file_format = ImageFileFormat.Dds
                    texture_format = Format.R8G8B8
                    ext = ".dds"
                Case "A8R8G8B8"
                    file_format = ImageFileFormat.Dds
                    texture_format = Format.A8R8G8B8
                    ext = ".dds"
                Case "DXT1"
                    file_format = ImageFileFormat.Dds
                    texture_format = Format.Dxt1
                    ext = ".dds"
                Case "DXT2"
                    file_format = ImageFileFormat.Dds
                    texture_format = Format.Dxt2
                    ext = ".dds"
                Case "DXT3"
                    file_format = ImageFileFormat.Dds
                    texture_format = Format.Dxt3
                    ext = ".dds"
                Case "DXT4"
                    file_format = ImageFileFormat.Dds
                    texture_format = Format.Dxt4
                    ext = ".dds"
                Case "DXT5"
                    file_format = ImageFileFormat.Dds
                    texture_format = Format.Dxt5
                    ext = ".dds"
            End Select

            'DXT
            Dim pp As New PresentParameters
            pp.Windowed = True
            pp.SwapEffect = SwapEffect.Discard
            pp.PresentationInterval = PresentInterval.One
            ' A windowed hardware Direct3D device on adapter 0, tied to this form, gives
            ' TextureLoader the device it needs. It is created once per slicing run.
            Dim dev As New Device(0, DeviceType.Hardware, Me.Handle, CreateFlags.HardwareVertexProcessing, pp)

            Dim GPUTexture As Texture = Nothing

            ' Whatever throws, the device, the last texture, the graphics and the bitmap are disposed
            ' and the cursor is restored.
            Try
                ' Rows are the outer loop and columns the inner one, so files are written row by
                ' row.
                For Y As Integer = 0 To count - 1
                    For X As Integer = 0 To count - 1
                        gr.Clear(Color.Black)

                        ' Tile (X, Y) starts at the selection's source origin, offset by whole
                        ' tile sizes.
                        rec.Location = New Point(selection_rect.X + (X * size_new.Width), selection_rect.Y + (Y * size_new.Height))

                        ' Copies the tile's source pixels to the bitmap's origin; the scale
                        ' transform set above stretches them to fill 512×512.
                        gr.DrawImage(source_img, New Rectangle(0, 0, rec.Width, rec.Height), rec, GraphicsUnit.Pixel)
                        ' Each tile passes through an in-memory BMP so TextureLoader can convert it to
                        ' texture_format. The stream is emptied before saving and rewound before loading.
                        msTile.SetLength(0)
                        img.Save(msTile, ImageFormat.Bmp)
                        msTile.Seek(0, SeekOrigin.Begin)

                        ' Loads at 512×512 with one mip level, in the managed pool, with no
                        ' filtering and a colour key of 0.
                        GPUTexture = TextureLoader.FromStream(dev, msTile, 512, 512, 1, Usage.None, texture_format, Pool.Managed, Filter.None, Filter.None, 0)

                        ' Names are "tx0" + column + "x0" + row, so column 2, row 3 saves as
                        ' tx02x03 plus the extension. The path is joined with a backslash.
                        TextureLoader.Save(p & "\tx0" & X & "x0" & Y & ext, file_format, GPUTexture)

                        ' Each tile's texture is released before the next one is loaded.
                        GPUTexture.Dispose()
                    Next
                Next
            Finally
                If Not GPUTexture Is Nothing Then GPUTexture.Dispose()
                dev.Dispose()
                gr.Dispose()
                img.Dispose()

                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub cmdSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelAll.Click
        sel_rect.Location = New Point(0, 0)
        ' Resets the selection the same way MakeThumbnail does: the whole preview, trimmed to a
        ' square in square mode.
        sel_rect.Size = pic.Image.Size
        If chkSquare.Checked Then
            If pic.Image.Width > pic.Image.Height Then
                sel_rect.Width = pic.Image.Height
            Else
                sel_rect.Height = pic.Image.Width
            End If
        End If
        UpdatePos()
        pic.Refresh()
    End Sub

    Private Sub rdo4x4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdo4x4.CheckedChanged
        ' Any state other than the 4×4 button checked means an 8×8 grid. The refresh redraws the
        ' grid lines.
        If rdo4x4.Checked Then
            count = 4
        Else
            count = 8
        End If
        pic.Refresh()
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' count is set here as well as in rdo4x4_CheckedChanged, so it matches the radio buttons
        ' before any image is loaded.
        If rdo4x4.Checked Then
            count = 4
        Else
            count = 8
        End If

        ' Slicing and the options stay disabled until an image loads.
        cmdSlice.Enabled = False
        grp.Enabled = False

        ' Without AllowDrop the picture box raises no DragEnter or DragDrop events.
        pic.AllowDrop = True


        ' These strings must match the Case labels in Slice. A8R8G8B8 is preselected.
        cboFormat.Items.Add("Bitmap")
        cboFormat.Items.Add("Jpeg")
        cboFormat.Items.Add("DXT1")
        cboFormat.Items.Add("DXT2")
        cboFormat.Items.Add("DXT3")
        cboFormat.Items.Add("DXT4")
        cboFormat.Items.Add("DXT5")
        cboFormat.Items.Add("R8G8B8")
        cboFormat.Items.Add("A8R8G8B8")
        cboFormat.SelectedItem = "A8R8G8B8"

    End Sub

    Private Sub pic_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pic.DragEnter
        ' Only file drops are accepted, shown as a copy.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub pic_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pic.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Only the first dropped file is used; the steps after it match tsOpen_Click.
            Dim MyFiles() As String = e.Data.GetData(DataFormats.FileDrop)

            cmdSlice.Enabled = True
            grp.Enabled = True
            sel_rect = Rectangle.Empty

            filename = MyFiles(0)
            If filename = "" Then Exit Sub
            MakeThumbnail()
        End If
    End Sub

    ''' <summary>
    ''' The text is parsed on every key release as "x; y" in source pixels. Val reads the leading
    ''' number and gives 0 for text that does not start with one. Dividing by pic_scale converts to
    ''' preview pixels, so "300; 150" at scale 2 gives (150, 75).
    ''' </summary>
    Private Sub txtPos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPos.KeyUp
        Dim s$ = txtPos.Text
        Dim p% = InStr(s, ";")
        If Not p% = 0 Then
            sel_rect.X = Val(Strings.Left(s, p% - 1)) / pic_scale.X
            sel_rect.Y = Val(Strings.Right(s, Len(s) - p%)) / pic_scale.Y

            ' The position itself is not limited. Width and height are cut so the selection ends
            ' at the preview edge, and only txtSize is rewritten; txtPos stays as typed.
            If sel_rect.X + sel_rect.Width > pic.Image.Width Then
                sel_rect.Width = pic.Image.Width - sel_rect.X
                txtSize.Text = P2T(New Point(sel_rect.Width * pic_scale.X, sel_rect.Height * pic_scale.Y))
            End If
            If sel_rect.Y + sel_rect.Height > pic.Image.Height Then
                sel_rect.Height = pic.Image.Height - sel_rect.Y
                txtSize.Text = P2T(New Point(sel_rect.Width * pic_scale.X, sel_rect.Height * pic_scale.Y))
            End If

            pic.Refresh()
        End If
    End Sub

    Private Sub txtSize_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSize.KeyUp
        Dim s$ = txtSize.Text
        Dim p% = InStr(s, ";")
        If Not p% = 0 Then
            ' Width and height are parsed the same way and converted to preview pixels.
            sel_rect.Width = Val(Strings.Left(s, p% - 1)) / pic_scale.X
            sel_rect.Height = Val(Strings.Right(s, Len(s) - p%)) / pic_scale.Y

            ' When the size overflows the preview it is cut, and the box being typed into is
            ' rewritten with the corrected source size.
            If sel_rect.X + sel_rect.Width > pic.Image.Width Then
                sel_rect.Width = pic.Image.Width - sel_rect.X
                txtSize.Text = P2T(New Point(sel_rect.Width * pic_scale.X, sel_rect.Height * pic_scale.Y))
            End If
            If sel_rect.Y + sel_rect.Height > pic.Image.Height Then
                sel_rect.Height = pic.Image.Height - sel_rect.Y
                txtSize.Text = P2T(New Point(sel_rect.Width * pic_scale.X, sel_rect.Height * pic_scale.Y))
            End If

            pic.Refresh()
        End If
    End Sub

    Private Sub tsHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsHelp.Click
        ' Shows the about box without blocking the main form.
        AboutBox.Show()
    End Sub
End Class
