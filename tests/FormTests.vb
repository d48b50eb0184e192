Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The skinned window and its controls, made from the designer code as the program makes them.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Raises a control's event the way Windows Forms does, through its protected On... method.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' GetMethod on the Control type finds the protected method declared there, and Invoke
        ' dispatches virtually, so any override in ndButton or the form is what runs, just as when
        ' Windows Forms raises the event.
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    ''' <summary>
    ''' Renders the control at its full size into a new bitmap without showing it on screen, so the
    ''' tests can read pixels; the caller owns the bitmap.
    ''' </summary>
    Private Shared Function Painted(ByVal target As Control) As Bitmap
        Dim bmp As New Bitmap(target.Width, target.Height)
        target.DrawToBitmap(bmp, New Rectangle(0, 0, target.Width, target.Height))
        Return bmp
    End Function

    ''' <summary>
    ''' The flat colour of one of the program's placeholder images.
    ''' </summary>
    Private Shared Function Colour(ByVal resource As String) As Integer
        ' The placeholder images are one flat colour, so pixel (0, 0) stands for the whole image;
        ' the ARGB integer is returned so that it compares equal to the pixels read from Painted.
        Return CType(Global.Launcher.My.Resources.ResourceManager.GetObject(resource), Bitmap).GetPixel(0, 0).ToArgb()
    End Function

    <Fact>
    Public Sub LauncherFormPaintsItsSkinnedBackgroundAndButtons()
        Using form As New LauncherForm()
            Assert.Equal(FormBorderStyle.None, form.FormBorderStyle)
            Assert.Equal("140,60,20,55", form.ndSplit)
            Dim background As Integer = Colour("background_white")
            ' Because the back colour differs from the image's colour, a matching pixel proves the
            ' image was drawn and not just the background filled.
            Assert.NotEqual(form.BackColor.ToArgb(), background)
            Dim window As Bitmap = Painted(form)
            ' A corner piece and the stretched middle piece of the nine-part grid.
            Assert.Equal(background, window.GetPixel(5, 5).ToArgb())
            ' With the split 140,60,20,55, (5, 5) lies in the 140 by 60 top-left corner; the
            ' horizontal centre lies between the 140 and 20 side strips, and 70 rows up is above
            ' the 55-row bottom strip, so this pixel falls in the stretched middle piece.
            Assert.Equal(background, window.GetPixel(form.ClientSize.Width \ 2, form.ClientSize.Height - 70).ToArgb())

            Dim closeButton As Bitmap = Painted(form.btnClose)
            Assert.Equal(Colour("btn"), closeButton.GetPixel(2, 2).ToArgb())
            ' Opposite corners both in the normal image's colour show that the image fills the
            ' whole button.
            Assert.Equal(Colour("btn"), closeButton.GetPixel(form.btnClose.Width - 3, form.btnClose.Height - 3).ToArgb())
            ' The white caption "关闭" is drawn in the middle of the button.
            Dim whiteFound As Boolean = False
            For x As Integer = 0 To closeButton.Width - 1
                ' Only the middle row is scanned; any pixel brighter than 0.9 counts as caption
                ' ink.
                If closeButton.GetPixel(x, closeButton.Height \ 2).GetBrightness() > 0.9 Then whiteFound = True
            Next
            Assert.True(whiteFound)
        End Using
    End Sub

    <Fact>
    Public Sub ButtonShowsHoverPressedAndLeaveImages()
        Using form As New LauncherForm()
            Dim button As ndButton = form.btnClose
            Raise(button, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
            Assert.Equal(Colour("btn_h"), Painted(button).GetPixel(2, 2).ToArgb())
            ' A left-button press switches from the hover image to the pressed image.
            Raise(button, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.Equal(Colour("btn_d"), Painted(button).GetPixel(2, 2).ToArgb())
            ' While the left button is held, a move keeps the pressed image.
            Raise(button, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 6, 6, 0))
            Assert.Equal(Colour("btn_d"), Painted(button).GetPixel(2, 2).ToArgb())
            ' Leaving returns to the normal image, even though the button was never released.
            Raise(button, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal(Colour("btn"), Painted(button).GetPixel(2, 2).ToArgb())

            ' The iPhone button has no leave image: nothing is drawn until the mouse is over it.
            Dim choose As ndButton = form.btnChooseiPhone
            ' Before any hover, the corner must not yet show the hover image.
            Assert.NotEqual(Colour("Item_Selected"), Painted(choose).GetPixel(2, 2).ToArgb())
            Raise(choose, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
            Assert.Equal(Colour("Item_Selected"), Painted(choose).GetPixel(2, 2).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' Mean row of the pixels that the test picks out, such as the dark pixels of black text.
    ''' </summary>
    Private Shared Function InkRow(ByVal bmp As Bitmap, ByVal isInk As Func(Of Color, Boolean)) As Double
        Dim rows As New List(Of Integer)
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                If isInk(bmp.GetPixel(x, y)) Then rows.Add(y)
            Next
        Next
        ' Each matching pixel counts once, so this is the mean y of the ink; if no pixel matches,
        ' Average throws on the empty list.
        Return rows.Average()
    End Function

    <Fact>
    Public Sub HintOnTheButtonMovesTheCaptionUpAndStandsBelowIt()
        ' Dark means all three channels below 100; red means a strong red channel and a weak green
        ' one, so the two tests never pick the same pixel.
        Dim black As Func(Of Color, Boolean) = Function(c) c.R < 100 AndAlso c.G < 100 AndAlso c.B < 100
        Dim red As Func(Of Color, Boolean) = Function(c) c.R > 150 AndAlso c.G < 100
        Using button As New ndButton()
            button.Size = New Size(200, 80)
            button.ndTextAlign = ContentAlignment.MiddleCenter
            button.ndTextColor = Color.Black
            button.ndText = "Caption"
            button.ndToolTip = "hint"
            button.ndToolTipColor = Color.Red
            button.ndToolTipFont = New Font(button.Font.FontFamily, 16, GraphicsUnit.Pixel)
            ' The caption's position is measured first with the hint not drawn on the button.
            Dim alone As Double = InkRow(Painted(button), black)
            button.ndShowToolTipOnButton = True
            Dim both As Bitmap = Painted(button)
            ' With middle alignment the caption moves up by half the hint's height.
            Dim hintHeight As Integer = CInt(Graphics.FromImage(both).MeasureString("hint", button.ndToolTipFont).Height)
            ' The one-row tolerance absorbs rounding: if the measured hint height is 18, the
            ' caption must rise by 8 to 10 rows.
            Assert.InRange(alone - InkRow(both, black), hintHeight / 2 - 1, hintHeight / 2 + 1)
            ' The red hint's mean row must sit more than five rows below the caption's.
            Assert.True(InkRow(both, red) > InkRow(both, black) + 5)
        End Using
    End Sub

    <Fact>
    Public Sub BorderlessFormIsDraggedByTheMouse()
        Using form As New LauncherForm()
            form.Location = New Point(100, 100)
            Raise(form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 5, 0))
            Raise(form, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 15, 8, 0))
            ' Pressed at (10, 5) and moved to (15, 8), the window follows the offset (5, 3), from
            ' (100, 100) to (105, 103).
            Assert.Equal(New Point(105, 103), form.Location)
            Raise(form, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 15, 8, 0))
            ' After the button is released, a further move must not drag the window, even though
            ' the event still reports the left button.
            Raise(form, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 40, 40, 0))
            Assert.Equal(New Point(105, 103), form.Location)

            ' A window with a border is not dragged.
            form.FormBorderStyle = FormBorderStyle.Sizable
            Raise(form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 5, 0))
            Raise(form, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 15, 8, 0))
            ' With a sizable border the same press and move leave the window where it was.
            Assert.Equal(New Point(105, 103), form.Location)
        End Using
    End Sub

    <Fact>
    Public Sub EscapeClosesTheFormUnlessSwitchedOffOrCancelled()
        Using kept As New ndForm(), blocked As New ndForm(), cancelled As New ndForm(), closed As New ndForm()
            kept.PressEscCanClose = False
            blocked.CanClose = False
            AddHandler cancelled.FormClosing, Sub(sender, e) e.Cancel = True
            For Each form As ndForm In New ndForm() {kept, blocked, cancelled, closed}
                form.Show()
                Raise(form, "OnKeyDown", New KeyEventArgs(Keys.Escape))
                ' DoEvents lets any close queued by the key press run before the forms' visibility
                ' is checked.
                Application.DoEvents()
            Next
            Assert.True(kept.Visible)
            Assert.True(blocked.Visible)
            Assert.True(cancelled.Visible)
            Assert.False(closed.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SplitStructureReadsFourNumbersOrGivesZeros()
        Dim split As New ndGuiSplitStructure("140,60,20,55")
        Assert.Equal(New Integer() {140, 60, 20, 55}, New Integer() {split.Width1, split.Height1, split.Width2, split.Height2})
        Assert.Equal("140,60,20,55", split.GetString)
        ' Three numbers are not enough, so every value falls back to zero.
        Assert.Equal("0,0,0,0", New ndGuiSplitStructure("19,15,19").GetString)
        Assert.Equal("0,0,0,0", New ndGuiSplitStructure("a,b,c,d").GetString)
    End Sub

End Class
