Imports System.IO
Imports System.Reflection

''' <summary>
''' Drives frmMain as a user would: makes the image to open, answers its dialogs and raises the
''' events of its controls.
''' </summary>
Module Ui
    ''' <summary>
    ''' The colour of cell x, y of a test image, which is cut into 4 × 4 cells. Never pure red,
    ''' the colour of the selection's grid.
    ''' </summary>
    Function CellColor(ByVal x As Integer, ByVal y As Integer) As Color
        Return Color.FromArgb(30 + 60 * x, 30 + 60 * y, 90)
    End Function

    ''' <summary>
    ''' Saves a w × h PNG of 4 × 4 coloured cells in a new folder of its own.
    ''' </summary>
    Function NewImage(ByVal w As Integer, ByVal h As Integer) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "slice-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, "source.png")
        Using bmp As New Bitmap(w, h), g As Graphics = Graphics.FromImage(bmp)
            For y As Integer = 0 To 3
                For x As Integer = 0 To 3
                    Using b As New SolidBrush(CellColor(x, y))
                        g.FillRectangle(b, x * w \ 4, y * h \ 4, w \ 4 + 1, h \ 4 + 1)
                    End Using
                Next
            Next
            bmp.Save(file)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Runs act on the next modal dialog that opens on this thread, titled title if one is given.
    ''' </summary>
    Sub Answer(ByVal act As Action(Of Form), Optional ByVal title As String = Nothing)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso (title Is Nothing OrElse f.Text = title))
                               If dlg Is Nothing Then Exit Sub
                               t.Dispose()
                               act(dlg)
                           End Sub
        t.Start()
    End Sub

    Function Button(ByVal dlg As Form, ByVal text As String) As Button
        Return dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = text)
    End Function

    ''' <summary>
    ''' Opens file with the toolbar's Open button of form, or of a new main window, typing the
    ''' name into the file dialog.
    ''' </summary>
    Function Open(ByVal file As String, Optional ByVal form As Slice.frmMain = Nothing) As Slice.frmMain
        If form Is Nothing Then
            form = New Slice.frmMain
            form.Show()
        End If
        ' A folder with no pictures: Mono's dialog hangs when closed while it draws their thumbnails.
        form.ofd.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory
        Answer(Sub(dlg)
                   dlg.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   Button(dlg, "Open").PerformClick()
               End Sub)
        form.tsOpen.PerformClick()
        Return form
    End Function

    ''' <summary>
    ''' Raises the event name of ctl through its protected On… method, as Windows Forms does.
    ''' </summary>
    Sub Raise(ByVal ctl As Control, ByVal name As String, ByVal args As EventArgs)
        GetType(Control).GetMethod("On" & name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, New Object() {args})
    End Sub

    ''' <summary>
    ''' Presses button at the first point, moves through the others and lets go at the last.
    ''' </summary>
    Sub Drag(ByVal form As Slice.frmMain, ByVal button As MouseButtons, ByVal ParamArray points() As Point)
        Raise(form.pic, "MouseDown", New MouseEventArgs(button, 1, points(0).X, points(0).Y, 0))
        For Each p As Point In points.Skip(1)
            Raise(form.pic, "MouseMove", New MouseEventArgs(button, 0, p.X, p.Y, 0))
        Next
        Dim last As Point = points(points.Length - 1)
        Raise(form.pic, "MouseUp", New MouseEventArgs(button, 1, last.X, last.Y, 0))
    End Sub

    ''' <summary>
    ''' The selection in thumbnail pixels, as the picture draws it.
    ''' </summary>
    Function Selection(ByVal form As Slice.frmMain) As Rectangle
        Return GetType(Slice.frmMain).GetField("sel_rect", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)
    End Function
End Module
