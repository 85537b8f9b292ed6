' Drives Form1 through its own controls and handlers, as a user would. A MsgBox is read and closed
' by a timer inside its modal loop, so no test waits on it.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test and calls Dispose after it, so
    ''' every test starts on a fresh form with slot 1 selected, Deg mode and no saved zoom.
    ''' </summary>
    ReadOnly calc As New GraphicCalc.Form1()

    Public Sub New()
        ' Show raises Load, and Form1_Load wires the keypad, sets the -5..5 window and gives each
        ' slot its colour.
        calc.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        calc.Dispose()
    End Sub

    Private Function Field(ByVal name As String) As Object
        ' The form's private fields are read by reflection. A misspelt name makes GetField return
        ' Nothing, and GetValue then throws.
        Return GetType(GraphicCalc.Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(calc)
    End Function

    ' Clicks the button and returns the text of the message box that its handler shows, if any.
    Private Shared Function MessageOf(ByVal button As Button) As String
        Dim text As String = Nothing
        ' The tick fires inside the message loop that the box runs, so it can close the box. If
        ' the click shows no box, text stays Nothing; if it shows several in turn, only the last
        ' text is kept.
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   ' ToArray copies the matches first, because Close removes a
                                   ' form from OpenForms while the loop runs over it.
                                   For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                                       text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                       box.Close()
                                   Next
                               End Sub
        timer.Start()
        button.PerformClick()
        ' Lets pending paints and ticks run before the timer is disposed.
        Application.DoEvents()
        timer.Dispose()
        Return text
    End Function

    Private Function Calculate(ByVal formula As String) As String
        ' Bcalc_Click stores txt into the current slot before evaluating, so this also overwrites
        ' that slot.
        calc.txt.Text = formula
        Return MessageOf(calc.Bcalc)
    End Function

    ' Each row is a formula and the message that Calculate shows for it.
    Private Sub AssertCalculates(ByVal cases(,) As String)
        For i = 0 To cases.GetLength(0) - 1
            ' Both sides carry the formula, so a failing row names its case.
            Assert.Equal(cases(i, 0) & " = " & cases(i, 1), cases(i, 0) & " = " & Calculate(cases(i, 0)))
        Next
    End Sub

    Private Sub Press(ByVal ParamArray keys() As Button)
        For Each key In keys
            key.PerformClick()
        Next
    End Sub

    ' Counts the plot's pixels of this colour that lie more than the given rows off the x axis.
    Private Function Pixels(ByVal color As Color, Optional ByVal offXAxis As Integer = -1) As Integer
        Dim plot = CType(Field("bitmap"), Bitmap)
        Dim axis = CInt(CSng(Field("y0")))
        Dim count = 0
        For x = 0 To plot.Width - 1
            For y = 0 To plot.Height - 1
                ' Colours are compared by ARGB because a pixel read back never equals a named
                ' Color. With the default of -1, every row counts.
                If Math.Abs(y - axis) > offXAxis And plot.GetPixel(x, y).ToArgb() = color.ToArgb() Then count += 1
            Next
        Next
        Return count
    End Function

    Private Sub Mouse(ByVal name As String, ByVal x As Integer, ByVal y As Integer)
        ' Invoking the protected OnMouse methods raises pDraw's mouse events, so the form's
        ' handlers run with no real cursor.
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(calc.pDraw, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    Private Function Window() As String
        Return String.Join(" ", {"xmin", "xmax", "ymin", "ymax"}.Select(Function(name) Math.Round(CSng(Field(name)), 2)))
    End Function

    <Fact>
    Public Sub CalculateShowsTheValueOfWhatTheKeypadTyped()
        Press(calc.B2, calc.Badd, calc.B3, calc.Bmultiply, calc.B4)
        Assert.Equal("2+3*4", calc.txt.Text)
        Assert.Equal("14", MessageOf(calc.Bcalc))
        Assert.Equal("Syntax Error", Calculate("2+*3"))
    End Sub

    <Fact>
    Public Sub CalculateFollowsPriorityOrderParenthesesAndSigns()
        ' 2^3^2 gives 64 because operators of equal priority run left to right: (2^3)^2.
        Dim cases = New String(,) {
            {"8-2-1", "5"}, {"8/2/2", "2"}, {"2^3^2", "64"}, {"2+3*4^2", "50"}, {"0.1+0.2", "0.3"},
            {"(2+3)*4", "20"}, {"2*(3+(4-1))", "12"}, {"-2+5", "3"}, {"2*-3", "-6"}, {"-(2+3)*2", "-10"},
            {"2+", "Syntax Error"}, {"abc", "Syntax Error"}}
        AssertCalculates(cases)
    End Sub

    <Fact>
    Public Sub FunctionKeysReadAnglesInDegThenInRad()
        Dim degrees = New String(,) {
            {"sin(30)", "0.5"}, {"cos(60)", "0.5"}, {"tan(45)", "1"}, {"asin(0.5)", "30"}, {"acos(0.5)", "60"},
            {"atan(1)", "45"}, {"log(1000)", "3"}, {"ln(e)", "1"}, {"abs(2-5)", "3"}, {"2*sin(30)+1", "2"}, {"pi", "3.1415926536"}}
        AssertCalculates(degrees)
        ' In Rad, cvrtDEGREE is 1; the second click restores Deg.
        calc.mnuDEGREE.PerformClick()
        Assert.Equal("Rad", calc.mnuDEGREE.Text)
        Assert.Equal("1", Calculate("sin(pi/2)"))
        Assert.Equal("-1", Calculate("cos(pi)"))
        Assert.Equal("1.5707963268", Calculate("asin(1)"))
        calc.mnuDEGREE.PerformClick()
        Assert.Equal("0.5", Calculate("sin(30)"))
    End Sub

    <Fact>
    Public Sub CalculatePlotsEverySlotInItsColourAndReportsTheOneThatFails()
        calc.txt.Text = "X*X"
        calc.btnNextFnc.PerformClick()
        calc.txt.Text = "X"
        calc.btnNextFnc.PerformClick()
        ' Slots 1 and 2 are already saved by Next. Bcalc saves this one into slot 3, which fails
        ' to parse. The other slots are still drawn.
        calc.txt.Text = "2+*X"
        Assert.Equal("Fnc(3): Syntax Error", MessageOf(calc.Bcalc))
        Assert.False(calc.Panel1.Visible)
        Assert.True(calc.pnlZOOM.Visible)
        Assert.True(Pixels(Color.Brown) > 0)
        Assert.True(Pixels(Color.DarkGoldenrod) > 0)
        ' Prev saves the current text, steps back one slot and shows that slot's saved text.
        calc.btnPREVfnc.PerformClick()
        Assert.Equal("X", calc.txt.Text)
        calc.btnPREVfnc.PerformClick()
        Assert.Equal("X*X", calc.txt.Text)
        calc.Bkeys.PerformClick()
        Assert.True(calc.Panel1.Visible)
        Assert.False(calc.pnlZOOM.Visible)
    End Sub

    <Fact>
    Public Sub PressingOnTheGraphShowsThePoint()
        calc.txt.Text = "X*X"
        calc.Bcalc.PerformClick()
        ' Down and up at the same pixel give a flat drag, so there is no zoom, only the readout.
        ' With zoomx 20 and x0 100, column 150 reads x 2.5, and X*X gives 6.25.
        Mouse("OnMouseDown", 150, 100)
        Mouse("OnMouseUp", 150, 100)
        Assert.Equal("x: 2.5", calc.lblX.Text)
        Assert.Equal("y: 0.536", calc.lblY.Text)
        Assert.Equal("f(x): 6.25", calc.lblF.Text)
    End Sub

    <Fact>
    Public Sub ZoomBoxOutLastAutoAndZoomArea()
        calc.txt.Text = "X"
        calc.Bcalc.PerformClick()
        Mouse("OnMouseDown", 50, 50)
        ' The squared drag length 20²+20² = 800 is under 1500, so release does not zoom.
        Mouse("OnMouseMove", 70, 70)
        Mouse("OnMouseUp", 70, 70)
        Assert.Equal("-5 5 -5 5", Window())
        Mouse("OnMouseDown", 50, 50)
        ' The same column makes the drag flat, so release does not zoom.
        Mouse("OnMouseMove", 50, 150)
        Mouse("OnMouseUp", 50, 150)
        Assert.Equal("-5 5 -5 5", Window())
        Mouse("OnMouseDown", 50, 50)
        Mouse("OnMouseMove", 150, 150)
        Mouse("OnMouseUp", 150, 150)
        ' Columns 50 and 150 map to -2.5 and 2.5. Rows 50 and 150 become ymax and ymin.
        Assert.Equal("-2.5 2.5 -1.7 2.77", Window())
        calc.bZoomOut.PerformClick()
        ' The x span 5 gives CLng(12.5) = 12 under banker's rounding, so -2.5-12 = -14.5. The y
        ' span 4.47 gives 11.
        Assert.Equal("-14.5 14.5 -12.7 13.77", Window())
        calc.BlastZoom.PerformClick()
        ' Last restores the window that bZoomOut saved through calcOldZoom.
        Assert.Equal("-2.5 2.5 -1.7 2.77", Window())
        calc.btnAutoZoom.PerformClick()
        ' The extents come from the plot of X over -2.5..2.5 that BlastZoom drew. A 5% margin
        ' gives about ±2.75, and accumulated Single steps make the ends inexact. Because f(x) = x,
        ' the y window equals the x window.
        Dim auto = Window().Split(" "c).Select(Function(v) CDbl(v)).ToArray()
        Assert.InRange(auto(0), -2.76, -2.7)
        Assert.InRange(auto(1), 2.7, 2.76)
        Assert.Equal(auto(0), auto(2))
        Assert.Equal(auto(1), auto(3))

        calc.MenuItem2.PerformClick()
        Assert.Equal(auto(1).ToString(), calc.txtMaxX.Text)
        ' CSng throws on a non-number, and the handler swallows it, so the panel stays open.
        calc.txtMinX.Text = "x"
        calc.bCLOSEZOOMPANEL.PerformClick()
        Assert.True(calc.Panel2.Visible)
        ' Equal bounds leave the handler early.
        calc.txtMinX.Text = auto(1).ToString()
        calc.bCLOSEZOOMPANEL.PerformClick()
        Assert.True(calc.Panel2.Visible)
        ' Swapped bounds are sorted by Math.Max and Math.Min.
        calc.txtMinX.Text = "3"
        calc.txtMaxX.Text = "-3"
        calc.txtMinY.Text = "-1"
        calc.txtMaxY.Text = "2"
        calc.bCLOSEZOOMPANEL.PerformClick()
        Assert.False(calc.Panel2.Visible)
        Assert.Equal("-3 3 -1 2", Window())
    End Sub

    <Fact>
    Public Sub ZoomOutGrowsEachSideByTwoAndAHalfSpansOrByOne()
        calc.txt.Text = "X"
        calc.Bcalc.PerformClick()
        calc.bZoomOut.PerformClick()
        ' Span 10 gives n = 25 on each side.
        Assert.Equal("-30 30 -30 30", Window())
        calc.MenuItem2.PerformClick()
        calc.txtMinX.Text = "0"
        calc.txtMaxX.Text = "2"
        calc.bCLOSEZOOMPANEL.PerformClick()
        calc.bZoomOut.PerformClick()
        ' The x span 2 gives 5, which is under 10, so each side grows by 1. The y boxes still hold
        ' -30..30, whose span 60 gives 150.
        Assert.Equal("-1 3 -180 180", Window())
    End Sub

    <Fact>
    Public Sub DerivativeIsDrawnInRed()
        calc.txt.Text = "X*X"
        calc.Bcalc.PerformClick()
        Assert.Equal(0, Pixels(Color.Red))
        ' The item toggles blnDerivative and redraws. The derivative of X*X, 2x, appears in red.
        calc.MenuItem3.PerformClick()
        Assert.True(calc.MenuItem3.Checked)
        Assert.True(Pixels(Color.Red) > 0)
    End Sub

    <Fact>
    Public Sub DegRadRedrawsAShownGraph()
        calc.txt.Text = "sin(X)"
        calc.Bcalc.PerformClick()
        ' In Deg, sin of -5..5 degrees stays within about 0.09, near the axis. In Rad it reaches
        ' ±1.
        Assert.Equal(0, Pixels(Color.Brown, 10))
        calc.mnuDEGREE.PerformClick()
        Assert.True(Pixels(Color.Brown, 10) > 0)
    End Sub

    <Fact>
    Public Sub MoreSwapsTheKeysAndCAllClearsEverySlot()
        calc.txt.Text = "X"
        calc.btnNextFnc.PerformClick()
        calc.txt.Text = "X*2"
        ' X*2 is never saved, because C-ALL below clears txt and every slot.
        calc.btnMore.PerformClick()
        Assert.Equal({"asin", "acos", "atan", "pi", "e", "abs", "C-ALL"},
                     {calc.Button5.Text, calc.Button6.Text, calc.Button7.Text, calc.Button8.Text, calc.Button9.Text, calc.Bdivide.Text, calc.Bclear.Text})
        calc.Bclear.PerformClick()
        Assert.Equal("Fnc: 1", calc.lblFncNum.Text)
        Assert.Equal("", calc.txt.Text)
        ' Next saves the empty text into slot 1 and shows slot 2, which C-ALL emptied.
        calc.btnNextFnc.PerformClick()
        Assert.Equal("", calc.txt.Text)
        calc.btnMore.PerformClick()
        Assert.Equal({"sin", "cos", "tan", "log", "ln", "/", "Clear"},
                     {calc.Button5.Text, calc.Button6.Text, calc.Button7.Text, calc.Button8.Text, calc.Button9.Text, calc.Bdivide.Text, calc.Bclear.Text})
    End Sub

    <Fact>
    Public Sub KeysInsertAtTheCaretOrOverTheSelectionAndBsAndClearDelete()
        calc.txt.Text = "123"
        calc.txt.SelectionStart = 1
        ' The key text goes in at the caret, and the caret moves past it.
        Press(calc.Badd)
        Assert.Equal("1+23", calc.txt.Text)
        Assert.Equal(2, calc.txt.SelectionStart)
        calc.txt.Select(2, 2)
        ' The selected 23 is replaced by the key text sin.
        Press(calc.Button5)
        Assert.Equal("1+sin", calc.txt.Text)
        ' With no selection, the character before the caret is deleted.
        Press(calc.Bbs)
        Assert.Equal("1+si", calc.txt.Text)
        calc.txt.Text = "2+3+2+3"
        calc.txt.Select(5, 2)
        ' With a selection, only the selected +3 is deleted and the caret stays at its start.
        Press(calc.Bbs)
        Assert.Equal("2+3+2", calc.txt.Text)
        Assert.Equal(5, calc.txt.SelectionStart)
        ' With the first key set, Clear empties only txt.
        Press(calc.Bclear)
        Assert.Equal("", calc.txt.Text)
    End Sub

    <Fact>
    Public Sub HelpAndAboutPanelsOpenAndClose()
        calc.MenuItem6.PerformClick()
        Assert.True(calc.pnlHelp.Visible)
        ' Form1_Load fills txtHelp through help().
        Assert.Contains("Graphic Calculator", calc.txtHelp.Text)
        calc.Button11.PerformClick()
        Assert.False(calc.pnlHelp.Visible)
        calc.MenuItem7.PerformClick()
        Assert.True(calc.pnlAbout.Visible)
        Assert.NotNull(calc.PictureBox1.Image)
        calc.Button10.PerformClick()
        Assert.False(calc.pnlAbout.Visible)
    End Sub
End Class
