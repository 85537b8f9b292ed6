' Runs a calculator that either evaluates a typed expression or graphs up to six functions of X.
' Keypad buttons edit txt, whose text is copied into the selected one of six Fmla slots on
' Calculate or on switching slots. cvrtStringToFormula parses one slot into the shared Num and Opr
' arrays, and calcFormula evaluates that parse for any x. So a parse must come before evaluation,
' and the arrays always hold the last slot parsed. calcGraph draws every slot into the off-screen
' bitmap, which pDraw's Paint handler copies to the screen. Zoom handlers change xmin, xmax, ymin
' and ymax, then call calcZOOM to rescale before calcGraph redraws.
Imports System.Drawing.Drawing2D

Partial Public Class Form1
	''' <summary>
	''' Routes the keypad buttons to B1_Click, which B1 already reaches through its Handles clause,
	''' so each key inserts its own caption.
	''' </summary>
	Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		AddHandler B2.Click, AddressOf B1_Click
		AddHandler B3.Click, AddressOf B1_Click
		AddHandler B4.Click, AddressOf B1_Click
		AddHandler B5.Click, AddressOf B1_Click
		AddHandler B6.Click, AddressOf B1_Click
		AddHandler B7.Click, AddressOf B1_Click
		AddHandler B8.Click, AddressOf B1_Click
		AddHandler B9.Click, AddressOf B1_Click
		AddHandler B0.Click, AddressOf B1_Click
		AddHandler Bperiod.Click, AddressOf B1_Click
		AddHandler Badd.Click, AddressOf B1_Click
		AddHandler Bmin.Click, AddressOf B1_Click
		AddHandler Bmultiply.Click, AddressOf B1_Click
		AddHandler Bdivide.Click, AddressOf B1_Click
		AddHandler Button2.Click, AddressOf B1_Click
		AddHandler Button1.Click, AddressOf B1_Click
		AddHandler Button3.Click, AddressOf B1_Click
		AddHandler Button4.Click, AddressOf B1_Click
		AddHandler Button5.Click, AddressOf B1_Click
		AddHandler Button6.Click, AddressOf B1_Click
		AddHandler Button7.Click, AddressOf B1_Click
		AddHandler Button8.Click, AddressOf B1_Click
		AddHandler Button9.Click, AddressOf B1_Click

		' calcZOOM must run after any change to the window so that zoomx, zoomy, x0 and y0 match
		' it; here the window spans 10 units on each axis.
		xmin = -5
		xmax = 5
		ymin = -5
		ymax = 5
		calcZOOM()
		' Trig operators multiply their argument by this factor and inverse ones divide their
		' result by it; π/180 means degree mode, and mnuDEGREE sets it to 1 for radians.
		cvrtDEGREE = Math.PI / 180
		blnAutoZoom = True

		pDraw.Left = 0
		pDraw.Top = 40
		Panel2.Left = 32
		Panel2.Top = 64
		Panel1.Left = 0
		Panel1.Top = 0
		pnlAbout.Left = 0
		pnlAbout.Top = 0
		pnlHelp.Left = 0
		pnlHelp.Top = 0
		ColorButtons(Me)
		ColorButtons(Panel1)
		ColorButtons(pnlZOOM)
		ColorButtons(Panel2)
		ColorButtons(pnlAbout)
		ColorButtons(pnlHelp)
		' Each of the six slots gets a fixed pen color, and txt is shown in the color of the
		' selected slot.
		Fmla(0).color = Color.Brown
		Fmla(1).color = Color.DarkGoldenrod
		Fmla(2).color = Color.DeepPink
		Fmla(3).color = Color.DarkOliveGreen
		Fmla(4).color = Color.Blue
		Fmla(5).color = Color.Teal
		txt.ForeColor = Fmla(0).color
		help()
	End Sub

	''' <summary>
	''' Inserts the clicked button's caption at the caret, first removing any selected text, then
	''' puts the caret just past the insert. Any error is swallowed silently.
	''' </summary>
	Private Sub B1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B1.Click
		Try
			If txt.SelectionLength = 0 Then
				Dim n As Short = txt.SelectionStart
				txt.Text = txt.Text.Insert(n, CType(sender, Button).Text)
				txt.SelectionStart = n + CType(sender, Button).Text.Length
			Else
				Dim n As Short = txt.SelectionStart
				txt.Text = txt.Text.Remove(n, txt.SelectionLength)
				txt.Text = txt.Text.Insert(n, CType(sender, Button).Text)
				txt.SelectionStart = n + CType(sender, Button).Text.Length
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' Backspace: with no selection it deletes the character before the caret and does nothing at
	''' the start; with a selection it deletes only the selection.
	''' </summary>
	Private Sub Bbs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bbs.Click
		Try
			If txt.Text.Length = 0 Then Exit Sub
			If txt.SelectionLength = 0 Then
				If txt.SelectionStart = 0 Then Exit Sub
				Dim n As Short = txt.SelectionStart
				txt.Text = txt.Text.Remove(n - 1, 1)
				txt.SelectionStart = n - 1
			Else
				Dim n As Short = txt.SelectionStart
				txt.Text = txt.Text.Remove(n, txt.SelectionLength)
				If n > 0 Then txt.SelectionStart = n Else txt.SelectionStart = 0
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' The caption reads C-ALL only on the second key page set by btnMore_Click; then all six slots
	''' are emptied and function 1 is selected again.
	''' </summary>
	Private Sub Bclear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bclear.Click
		txt.Text = ""
		If Bclear.Text = "C-ALL" Then
			Dim i As Short
			For i = 0 To 5
				Fmla(i).Text = ""
			Next
			fncI = 0
			lblFncNum.Text = "Fnc: " & fncI + 1
			txt.ForeColor = Fmla(fncI).color
		End If
	End Sub

	''' <summary>
	''' Saves the editor into the selected slot first so the check below sees the current text. A
	''' slot 0 formula with no X, while every other slot is empty, is evaluated once as a number;
	''' anything else is graphed. An empty slot 0 ends in the Syntax Error message.
	''' </summary>
	Private Sub Bcalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bcalc.Click
		Fmla(fncI).Text = txt.Text
		Dim OK As Boolean
		Try
			Dim i As Short
			For i = 1 To 5
				If Fmla(i).Text <> "" Then OK = True
			Next
			If Fmla(0).text.replace("X", "").replace("x", "") = Fmla(0).text And Not OK Then
				' With no X in the formula, the argument to calcFormula is never substituted; the
				' result is rounded to 10 decimals.
				cvrtStringToFormula(0)
				MsgBox(Math.Round(calcFormula(0), 10))
			Else
				calcGraph()
			End If
		Catch
			MsgBox("Syntax Error")
		End Try
	End Sub
	''' <summary>
	''' Redraws every nonempty slot into the off-screen bitmap through g, sampling one x per pixel
	''' column. It then invalidates pDraw so the Paint handler copies the bitmap. It also switches
	''' the form to graph mode and records the extents of all plotted points for auto zoom.
	''' </summary>
	Private Sub calcGraph()
		Dim blnF As Boolean
		Dim n As Short
		Dim blnFS As Boolean
		Dim pLine As New Pen(Color.Black)
		Dim pDerivative As New Pen(Color.Red)
		Dim bBack As New SolidBrush(Me.BackColor)
		AZxmin = 0
		AZxmax = -1000000000
		AZymin = 1000000000
		AZymax = -1000000000
		Panel1.Visible = False
		Bkeys.Visible = True
		pnlZOOM.Visible = True
		blnGraph = True
		txt.Left = 88
		txt.Width = 112
		' Clears the bitmap and draws the axes through the pixel origin x0, y0, which may lie
		' outside the panel.
		g.FillRectangle(bBack, 0, 0, pDraw.Width, pDraw.Height)
		g.DrawLine(pLine, 0, CInt(y0), pDraw.Width, CInt(y0))
		g.DrawLine(pLine, CInt(x0), 0, CInt(x0), pDraw.Height)
		' One step per pixel: a 10-unit window on a 200-pixel panel gives ix = 0.05.
		Dim ix As Single = (xmax - xmin) / pDraw.Width
		For n = 0 To 5
			blnF = False
			Dim x As Double = 0, m As Double = 0
			' xd is the x of the last derivative point inside the y window.
			Dim xd As Double = 0
			Dim x2 As Double = 0, c1 As Double = 0, c2 As Double = 0, d As Double = 0
			Try
				' A parse failure is reported for that slot only, and the slot is skipped while
				' the others are still drawn.
				If Fmla(n).Text <> "" Then
					cvrtStringToFormula(n)
					blnF = True
				End If
			Catch
				MsgBox("Fnc(" & n + 1 & "): Syntax Error")
			End Try
			Try
				If blnF Then
					pLine.Color = Fmla(n).color
					For x2 = xmin To xmax Step ix
						Try
							c2 = calcFormula(x2)
							If Not Double.IsNaN(c2) Then
								' A sample is joined to the previous one only when that sample was
								' exactly one step earlier, meaning no NaN or exception came
								' between them. Otherwise the point is drawn alone, so gaps such
								' as log of negatives break the curve. blnFS also requires the
								' previous point to lie inside the y window.
								If x2 = x + ix Then
									If blnFS Then _
									g.DrawLine(pLine, CSng(x0 + x2 * zoomx), CSng(y0 - c2 * zoomy), CSng(x0 + x * zoomx), CSng(y0 - m * zoomy))
									' Only the selected slot gets a derivative: the difference
									' quotient over the last step, plotted at x2. For x² at x2 = 1
									' with ix = 0.05, d = (1 - 0.9025)/0.05 = 1.95.
									If blnDerivative And n = fncI Then
										d = (c2 - m) / ix
										' The derivative segment connects to the previous
										' derivative value c1 only when that value lay inside the
										' y window at the step before; otherwise a single dot is
										' drawn.
										If x = xd + ix Then
											g.DrawLine(pDerivative, CSng(x0 + x2 * zoomx), CSng(y0 - d * zoomy), CSng(x0 + x * zoomx), CSng(y0 - c1 * zoomy))
										Else
											g.DrawLine(pDerivative, CSng(x0 + x2 * zoomx), CSng(y0 - d * zoomy), CSng(x0 + x2 * zoomx), CSng(y0 - d * zoomy))
										End If
										If d >= ymin And d <= ymax Then xd = x
										c1 = d
									End If
								Else
									g.DrawLine(pLine, CSng(x0 + x2 * zoomx), CSng(y0 - c2 * zoomy), CSng(x0 + x2 * zoomx), CSng(y0 - c2 * zoomy))
								End If
								' Extents for auto zoom. AZxmin 0 counts as unset; AZymin starts
								' at 1e9 and the maxima at -1e9 so the first value replaces them.
								If AZxmin = 0 Or x2 < AZxmin Then AZxmin = x2
								If x2 > AZxmax Then AZxmax = x2
								If c2 > AZymax Then AZymax = c2
								If c2 < AZymin Then AZymin = c2
								If c2 >= ymin And c2 <= ymax Then
									blnFS = True
								Else
									blnFS = False
								End If
								' These carry the last good sample into the next step. They do not
								' advance on NaN or exceptions, which is what makes the join test
								' above fail after a gap.
								x = x2
								m = c2
							End If
						Catch
						End Try
					Next
				End If
			Catch
			End Try
		Next n
		' The panel is repainted only here, once for all six curves.
		pDraw.Invalidate(New Rectangle(0, 0, pDraw.Width, pDraw.Height))
		Try
			' After the loop, Num and Opr hold whichever slot was parsed last; re-parsing the
			' selected slot lets pDraw_MouseDown evaluate it.
			cvrtStringToFormula(fncI)
		Catch ex As Exception
		End Try
		pLine.Dispose()
		pDerivative.Dispose()
		bBack.Dispose()
	End Sub
	''' <summary>
	''' Parses slot n in infix order, with operands in Num and the operator after each one in Opr.
	''' The binding priority is stored on the operand to the left of its operator. Priority is the
	''' calcPRI rank plus 4 per open parenthesis, so any parenthesized operator outranks everything
	''' outside.
	''' </summary>
	Private Sub cvrtStringToFormula(ByVal n As Short)
		Dim i As Short = 1
		Dim j As Short
		Dim Par As Short = -1
		Dim blnP As Boolean
		Dim pri As Short
		Dim stackI As Short
		Dim stackPRI(8) As Short
		Dim strNum As String
		Dim strVal As String
		Dim c As Char
		'*** Insert to Num ***
		For j = 1 To numI
			Num(j).pri = 0
			Num(j).owned = 0
			Num(j).x = 0
		Next j
		numI = 0
		oprI = 0
		' Padding with 0+ and +0 guarantees a first operand and a closing operator, so every
		' operator sits between two operands and the result collects into Num(1). A leading minus
		' becomes a subtraction from 0: -X+1 turns into 0+0-X+1+0.
		If Fmla(n).Text.Chars(0) = "-" Then
			strNum = "0+0" & Fmla(n).Text & "+0"
		Else
			strNum = "0+" & Fmla(n).Text & "+0"
		End If
		strNum = strNum.Replace("x", "X")
		' Negating a group becomes multiplication by -1, since the scanner only folds a minus into
		' a number or into X.
		strNum = strNum.Replace("-(", "-1*(")
		' Each function name becomes a dummy 0 operand followed by a one-letter operator, so f(a)
		' parses as the binary 0 f a. asin, acos and atan are replaced before sin, cos and tan so
		' their tails are not taken, and letter case tells inverse and natural-log codes apart.
		strNum = strNum.Replace("asin", "0S")
		strNum = strNum.Replace("acos", "0C")
		strNum = strNum.Replace("atan", "0T")
		strNum = strNum.Replace("abs", "0z")
		strNum = strNum.Replace("cos", "0c")
		strNum = strNum.Replace("tan", "0t")
		strNum = strNum.Replace("sin", "0s")
		strNum = strNum.Replace("log", "0l")
		strNum = strNum.Replace("ln", "0L")
		strNum = strNum.Replace("pi", Math.PI.ToString)
		strNum = strNum.Replace("e", Math.E.ToString)
		strNum = strNum.Replace(" ", "")
		' Scanning starts at 1 because index 0 is always the padding 0. Par marks the operator or
		' opening parenthesis just before the current operand, and the operand is the text between
		' Par and i.
		While i < strNum.Length
			blnP = False
			c = strNum.Chars(i)
			' Parentheses only shift pri and are then treated like a decimal point, which the
			' scanner passes over, so they never end an operand.
			If c = "(" Then
				pri += 4
				c = "."
				Par = i
			End If
			If c = ")" Then
				pri -= 4
				c = "."
			End If
			If c <> "." Then
				If i < strNum.Length - 1 Then
					' A minus counts as an operator only if a digit or X appears since Par.
					' Otherwise it is a sign kept in the number: in 2*-3, -3 becomes one operand.
					If Not Char.IsDigit(c) And c <> "X" Then
						If c = "-" Then
							For j = Par To i
								If Char.IsDigit(strNum.Chars(j)) Or strNum.Chars(j) = "X" Then
									blnP = True
								End If
							Next j
						Else
							blnP = True
						End If
					End If
				Else
					' The last character is always the padding 0; i is bumped so the substring
					' includes it, which closes the final operand.
					If Char.IsDigit(c) Then
						blnP = True
						i += 1
					End If
				End If
				If blnP Then
					numI += 1
					' Closing parentheses between Par and i are stripped, so (X) reads as X.
					strVal = strNum.Substring(Par + 1, i - Par - 1).Replace(")", "")
					If strVal = "X" Then
						Num(numI).val = 0
						Num(numI).x = 1
					ElseIf strVal = "-X" Then
						Num(numI).x = 2
					Else
						Num(numI).val = CDbl(strVal)
					End If
					Num(numI).pri += pri
					Par = i
					If Not Char.IsDigit(c) Then
						oprI += 1
						Opr(oprI) = CvrtOprToInt(c)
						Num(numI).pri += calcPRI(CShort(Opr(oprI)))
						' stackPRI holds the priorities of pending function operators, at most
						' eight. An operator at or above a pending one is raised by 1 per such
						' entry, and the stack is cut at the first higher one. This applies nested
						' calls inside-out: in sin cos X, sin gets 3 and cos gets 4, so cos runs
						' first.
						If stackI > 0 Then
							For j = 1 To stackI
								If Num(numI).pri >= stackPRI(j) Then
									Num(numI).pri += 1
								Else
									stackI = j - 1
									Exit For
								End If
							Next j
						End If
						If Char.ToLower(c) = "c" Or Char.ToLower(c) = "t" Or Char.ToLower(c) = "s" Or Char.ToLower(c) = "l" Or c = "z" Then
							stackI += 1
							stackPRI(stackI) = Num(numI).pri
						End If
					End If
					' pMAX only rises and is never lowered here, so it can exceed this formula's
					' highest level; calcFormula then scans the extra levels without finding a
					' match.
					If Num(numI).pri > pMAX Then pMAX = Num(numI).pri
				End If
			End If
			i += 1
		End While
	End Sub
	''' <summary>
	''' Evaluates the last parse at x on the NumC copy, so Num stays reusable for every sample. It
	''' applies operators from the highest priority down, left to right within a level. For 2*X+1 at
	''' x = 3, the parse 0+2*X+1+0 has priorities 0,1,0,0. Level 1 makes operand 2 equal 6, then
	''' level 0 folds 0+6, +1 and +0 into operand 1, giving 7.
	''' </summary>
	Private Function calcFormula(ByVal x As Double) As Double
		Dim i, pri As Short
		For i = 1 To numI
			NumC(i).pri = Num(i).pri
			NumC(i).owned = Num(i).owned
			NumC(i).x = Num(i).x
			NumC(i).val = Num(i).val
		Next
		For i = 1 To numI
			If NumC(i).x = 1 Then NumC(i).val = x
			If NumC(i).x = 2 Then NumC(i).val = -x
		Next i
		For pri = pMAX To 0 Step -1
			For i = 1 To numI - 1
				If NumC(i).pri = pri Then
					calcBinOpr(i, Opr(i), i + 1)
					' The right operand is now merged into its left neighbour; later operators
					' that reach it follow owned back to the operand holding the merged value.
					NumC(i + 1).owned = i
					calcFormula = NumC(1).val
				End If
			Next i
		Next pri
	End Function
	''' <summary>
	''' Applies opr between a and b after following each one's owned chain to the operand holding
	''' its merged value, and stores the result in a. Codes 6 to 14 read only b, because a is the
	''' padding 0. Code 0, which CvrtOprToInt returns for an unknown character, leaves a unchanged.
	''' </summary>
	Private Sub calcBinOpr(ByVal a As Short, ByVal opr As Short, ByVal b As Short)
        While NumC(a).owned <> 0
            a = NumC(a).owned
        End While
        While NumC(b).owned <> 0
            b = NumC(b).owned
        End While
		Select Case opr
			Case 1
				NumC(a).val += NumC(b).val
			Case 2
				NumC(a).val -= NumC(b).val
			Case 3
				NumC(a).val *= NumC(b).val
			Case 4
				NumC(a).val /= NumC(b).val
			Case 5
				NumC(a).val = Math.Pow(NumC(a).val, NumC(b).val)
			Case 6
				' Trig arguments are in the current angle unit: in degree mode, sin 30 computes
				' sin(30·π/180) = 0.5.
				NumC(a).val = Math.Sin(NumC(b).val * cvrtDEGREE)
			Case 7
				NumC(a).val = Math.Cos(NumC(b).val * cvrtDEGREE)
			Case 8
				NumC(a).val = Math.Tan(NumC(b).val * cvrtDEGREE)
			Case 9
				NumC(a).val = Math.Log10(NumC(b).val)
			Case 10
				' Inverse results are divided by the factor, so they come back in the current
				' unit.
				NumC(a).val = Math.Asin(NumC(b).val) / cvrtDEGREE
			Case 11
				NumC(a).val = Math.Acos(NumC(b).val) / cvrtDEGREE
			Case 12
				NumC(a).val = Math.Atan(NumC(b).val) / cvrtDEGREE
			Case 13
				NumC(a).val = Math.Log(NumC(b).val)
			Case 14
				NumC(a).val = Math.Abs(NumC(b).val)
		End Select
	End Sub

	''' <summary>
	''' Returns to the keypad and leaves graph mode, which makes pDraw_MouseDown ignore clicks.
	''' </summary>
	Private Sub Bkeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bkeys.Click

		Panel1.Visible = True
		pnlZOOM.Visible = False
		txt.Left = 24
		txt.Width = 176
		blnGraph = False
		Bkeys.Visible = False
	End Sub
	''' <summary>
	''' Comparisons are case sensitive, so s is sin (6) and S is asin (10); any other character
	''' returns 0.
	''' </summary>
	Function CvrtOprToInt(ByVal oprS As String) As Short
		If oprS = "+" Then
			CvrtOprToInt = 1
		ElseIf oprS = "-" Then
			CvrtOprToInt = 2
		ElseIf oprS = "*" Then
			CvrtOprToInt = 3

		ElseIf oprS = "/" Then
			CvrtOprToInt = 4
		ElseIf oprS = "^" Then
			CvrtOprToInt = 5
		ElseIf oprS = "s" Then
			CvrtOprToInt = 6
		ElseIf oprS = "c" Then
			CvrtOprToInt = 7
		ElseIf oprS = "t" Then
			CvrtOprToInt = 8
		ElseIf oprS = "l" Then
			CvrtOprToInt = 9
		ElseIf oprS = "S" Then
			CvrtOprToInt = 10
		ElseIf oprS = "C" Then
			CvrtOprToInt = 11
		ElseIf oprS = "T" Then
			CvrtOprToInt = 12
		ElseIf oprS = "L" Then
			CvrtOprToInt = 13
		ElseIf oprS = "z" Then
			CvrtOprToInt = 14
		End If
	End Function

	''' <summary>
	''' Ranks operator codes: + and - are 0, * and / are 1, ^ is 2 and functions are 3; unknown
	''' codes rank 0.
	''' </summary>
	Function calcPRI(ByVal I As Short) As Short
		If I = 1 Then
			calcPRI = 0
		ElseIf I = 2 Then
			calcPRI = 0
		ElseIf I = 3 Then
			calcPRI = 1
		ElseIf I = 4 Then
			calcPRI = 1
		ElseIf I = 5 Then
			calcPRI = 2
		ElseIf I = 6 Then
			calcPRI = 3
		ElseIf I = 7 Then
			calcPRI = 3
		ElseIf I = 8 Then
			calcPRI = 3
		ElseIf I = 9 Then
			calcPRI = 3
		ElseIf I = 10 Then
			calcPRI = 3
		ElseIf I = 11 Then
			calcPRI = 3
		ElseIf I = 12 Then
			calcPRI = 3
        ElseIf I = 13 Then
            calcPRI = 3
        ElseIf I = 14 Then
            calcPRI = 3
        End If
    End Function

    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' While a drag box is pending, this also draws Rect and clears the flag, so the next repaint
    ''' of those pixels shows only the bitmap and erases the box.
    ''' </summary>
    Private Sub pDraw_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pDraw.Paint
        If Not blnBOX Then
            e.Graphics.DrawImage(bitmap, 0, 0)
        Else
            e.Graphics.DrawImage(bitmap, 0, 0)
            e.Graphics.DrawRectangle(pBox, Rect)
            blnBOX = False
        End If
    End Sub

    ''' <summary>
    ''' Inverts calcZOOM to map pixels to graph units, flipping y because screen y grows downward.
    ''' f(x) uses the formula currently in Num, which is the selected slot.
    ''' </summary>
    Private Sub pDraw_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pDraw.MouseDown
        If Not blnGraph Then Exit Sub
        Dim y As Double
        lblX.Text = "x: " & Math.Round((e.X - x0) / zoomx, 3)
        lblY.Text = "y: " & Math.Round((-e.Y + y0) / zoomy, 3)
        Try
            y = calcFormula(Math.Round((e.X - x0) / zoomx, 3))
            lblF.Text = "f(x): " & Math.Round(y, 5)
        Catch ex As Exception
        End Try
        px = e.X
        py = e.Y
        blnDrag = True
        blnFirstMove = True
    End Sub
    ''' <summary>
    ''' For a 200-pixel width with x from -5 to 5, zoomx is 20 and x0 = 200 - 5·20 = 100; y0 is
    ''' ymax·zoomy because the top row is ymax.
    ''' </summary>
    Private Sub calcZOOM()
        Try
            zoomx = pDraw.Width / (xmax - xmin)
            zoomy = pDraw.Height / (ymax - ymin)
            x0 = pDraw.Width - xmax * zoomx
            y0 = 0 + ymax * zoomy
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each move after the first erases the previous box by repainting 1-pixel strips along its
    ''' four edges from the bitmap. It then repaints the strips of the new box with blnBOX set, so
    ''' Paint draws it. Update forces each repaint at once, which keeps the erase ahead of the draw.
    ''' </summary>
    Private Sub pDraw_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pDraw.MouseMove
        Try
            Dim myRectangle As Rectangle
            If blnDrag Then
                If blnFirstMove Then
                    blnFirstMove = False
                Else
                    calcDrawBox(myRectangle, lastX1, lastY1, lastX1, lastY2)
                    pDraw.Invalidate(myRectangle)
                    calcDrawBox(myRectangle, lastX1, lastY1, lastX2, lastY1)
                    pDraw.Invalidate(myRectangle)
                    calcDrawBox(myRectangle, lastX2, lastY2, lastX2, lastY1)
                    pDraw.Invalidate(myRectangle)
                    calcDrawBox(myRectangle, lastX2, lastY2, lastX1, lastY2)
                    pDraw.Invalidate(myRectangle)
                    pDraw.Update()
                End If

                ' Set only after the erase has painted, so the erase draws no box.
                blnBOX = True
                Rect.X = Math.Min(e.X, px)
                Rect.Y = Math.Min(e.Y, py)
                Rect.Width = Math.Max(e.X, px) - Rect.X
                Rect.Height = Math.Max(e.Y, py) - Rect.Y

                ' 1500 is the squared drag length, about 39 pixels. A shorter or flat box is red,
                ' and releasing it does not zoom.
                If (e.X - px) ^ 2 + (e.Y - py) ^ 2 < 1500 Or e.X = px Or e.Y = py Then
                    pBox.Color = Color.Red
                Else
                    pBox.Color = Color.Yellow
                End If
                calcDrawBox(myRectangle, px, py, e.X, py)
                pDraw.Invalidate(myRectangle)
                calcDrawBox(myRectangle, px, py, px, e.Y)
                pDraw.Invalidate(myRectangle)
                calcDrawBox(myRectangle, e.X, e.Y, px, e.Y)
                pDraw.Invalidate(myRectangle)
                calcDrawBox(myRectangle, e.X, e.Y, e.X, py)
                pDraw.Invalidate(myRectangle)
                pDraw.Update()
                ' Saved as the corners to erase on the next move or on release.
                lastX1 = Rect.X
                lastY1 = Rect.Y
                lastX2 = Rect.X + Rect.Width
                lastY2 = Rect.Y + Rect.Height
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Covers one horizontal or vertical edge, one pixel thick: (10,5) to (3,5) yields X 3, Y 5,
    ''' width 8, height 1.
    ''' </summary>
    Private Sub calcDrawBox(ByRef r As Rectangle, ByVal x1 As Short, ByVal y1 As Short, ByVal x2 As Short, ByVal y2 As Short)
        r.X = Math.Min(x1, x2)
        r.Y = Math.Min(y1, y2)
        r.Width = Math.Max(x1, x2) - r.X + 1
        r.Height = Math.Max(y1, y2) - r.Y + 1
    End Sub

    Private Sub pDraw_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pDraw.MouseUp
        Dim myRectangle As Rectangle
        Try
            If (e.X - px) ^ 2 + (e.Y - py) ^ 2 <= 1500 Or e.X = px Or e.Y = py Then
                calcDrawBox(myRectangle, lastX1, lastY1, lastX1, lastY2)
                pDraw.Invalidate(myRectangle)
                calcDrawBox(myRectangle, lastX1, lastY1, lastX2, lastY1)
                pDraw.Invalidate(myRectangle)
                calcDrawBox(myRectangle, lastX2, lastY2, lastX2, lastY1)
                pDraw.Invalidate(myRectangle)
                calcDrawBox(myRectangle, lastX2, lastY2, lastX1, lastY2)
                pDraw.Invalidate(myRectangle)
                pDraw.Update()
                blnDrag = False
            Else
                blnDrag = False
                ' The window is saved first so BlastZoom can return to it.
                calcOldZoom()
                xmin = (Math.Min(e.X, px) - x0) / zoomx
                ' The top pixel row of the box gives ymax, since screen y grows downward.
                ymax = (y0 - Math.Min(e.Y, py)) / zoomy
                xmax = (Math.Max(e.X, px) - x0) / zoomx
                ymin = (y0 - Math.Max(e.Y, py)) / zoomy
                calcZOOM()
                calcGraph()
            End If
        Catch
        End Try
    End Sub

    Private Sub bZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bZoomOut.Click
        Try
            calcOldZoom()
            ' Widens each side by 2.5 spans, so -5..5 becomes -30..30. A gain below 10 is replaced
            ' by 1, so a 2-unit span grows to only 4.
            Dim n As Long = CLng((xmax - xmin) * 2.5)
            If n < 10 Then n = 1
            xmin = xmin - n
            xmax += n
            n = CLng((ymax - ymin) * 2.5)
            If n < 10 Then n = 1
            ymin -= n
            ymax += n
            calcZOOM()
            calcGraph()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Keeps one step of zoom history for BlastZoom; the zoom handlers call it before changing the
    ''' window.
    ''' </summary>
    Private Sub calcOldZoom()
        Oxmin = xmin
        Oxmax = xmax
        Oymin = ymin
        Oymax = ymax
    End Sub
    ''' <summary>
    ''' The caption shows the unit in use; switching updates the factor and redraws when graphing.
    ''' </summary>
    Private Sub mnuDEGREE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDEGREE.Click
        If mnuDEGREE.Text = "Deg" Then
            mnuDEGREE.Text = "Rad"
            cvrtDEGREE = 1
        Else
            mnuDEGREE.Text = "Deg"
            cvrtDEGREE = Math.PI / 180
        End If
        If blnGraph Then calcGraph()
    End Sub

    Private Sub bCLOSEZOOMPANEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCLOSEZOOMPANEL.Click
        Try
            calcOldZoom()
            ' Max and Min accept the bounds typed into either box. A non-number throws and equal
            ' bounds leave at once, so the panel stays open.
            If CSng(txtMaxX.Text) = CSng(txtMinX.Text) Or CSng(txtMaxY.Text) = CSng(txtMinY.Text) Then Exit Sub
            xmax = Math.Max(CSng(txtMaxX.Text), CSng(txtMinX.Text))
            xmin = Math.Min(CSng(txtMaxX.Text), CSng(txtMinX.Text))
            ymax = Math.Max(CSng(txtMaxY.Text), CSng(txtMinY.Text))
            ymin = Math.Min(CSng(txtMaxY.Text), CSng(txtMinY.Text))
            Panel2.Visible = False
            calcZOOM()
            If blnGraph Then calcGraph()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens the window dialog filled with the current bounds, rounded to two decimals.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Panel2.Visible = True
        txtMaxX.Text = Math.Round(xmax, 2)
        txtMinX.Text = Math.Round(xmin, 2)
        txtMaxY.Text = Math.Round(ymax, 2)
        txtMinY.Text = Math.Round(ymin, 2)
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        MenuItem3.Checked = Not MenuItem3.Checked
        blnDerivative = Not blnDerivative
        calcZOOM()
        If blnGraph Then calcGraph()
    End Sub

    ''' <summary>
    ''' All four saved bounds at 0 means nothing has been saved yet. This handler does not save the
    ''' current window, so pressing it again changes nothing.
    ''' </summary>
    Private Sub BlastZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlastZoom.Click
        If Oxmin = 0 And Oymin = 0 And Oymax = 0 And Oxmax = 0 Then Exit Sub
        xmin = Oxmin
        xmax = Oxmax
        ymin = Oymin
        ymax = Oymax
        calcZOOM()
        calcGraph()
    End Sub

    ''' <summary>
    ''' Fits the window to the extents from the last calcGraph with a 5% margin: x from -5 to 5 and
    ''' y from -1 to 1 give -5.5..5.5 and -1.1..1.1. A flat range, such as a constant function,
    ''' leaves the window as it is.
    ''' </summary>
    Private Sub btnAutoZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoZoom.Click
        Try
            calcOldZoom()
            Dim ix, iy As Single
            ix = 0.05 * Math.Abs(AZxmax - AZxmin)
            iy = 0.05 * Math.Abs(AZymax - AZymin)
            If AZxmin < AZxmax And AZymin < AZymax Then
                xmin = AZxmin - ix
                xmax = AZxmax + ix
                ymin = AZymin - iy
                ymax = AZymax + iy
                calcZOOM()
                calcGraph()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Colors only direct children whose type is exactly Button, which is why Form1_Load calls it
    ''' once per panel.
    ''' </summary>
    Private Sub ColorButtons(ByVal control As Control)
        Dim c As Control
        Try
            For Each c In control.Controls
                If c.GetType.Equals(GetType(Button)) Then _
                c.BackColor = Color.FromArgb(82, 238, 191)
            Next
        Catch
        End Try
    End Sub

	''' <summary>
	''' Toggles the second key page. The same buttons then insert asin, acos, atan, pi, e and abs,
	''' all of which the parser rewrites, and Clear becomes C-ALL.
	''' </summary>
	Private Sub btnMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMore.Click
		If Button5.Text = "sin" Then
			Button5.Text = "asin"
			Button6.Text = "acos"
			Button7.Text = "atan"
            Button8.Text = "pi"
			Button9.Text = "e"
			Bdivide.Text = "abs"
			Bclear.Text = "C-ALL"
		Else
			Button5.Text = "sin"
			Button6.Text = "cos"
			Button7.Text = "tan"
			Button8.Text = "log"
			Button9.Text = "ln"
			Bdivide.Text = "/"
			Bclear.Text = "Clear"
		End If
	End Sub

	''' <summary>
	''' Handles both Next and Prev by caption. It saves the editor into the current slot and steps
	''' through the six slots with wraparound. In graph mode it reparses the new slot so clicks on
	''' the graph evaluate it.
	''' </summary>
	Private Sub btnNextFnc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextFnc.Click, btnPREVfnc.Click
		Try
			Fmla(fncI).Text = txt.Text
			If CType(sender, Button).Text = "Next" Then
				fncI += 1
				If fncI = 6 Then fncI = 0
			Else
				fncI -= 1
				If fncI = -1 Then fncI = 5
			End If
			If blnGraph Then
				Try
					cvrtStringToFormula(fncI)
				Catch ex As Exception
				End Try
			End If
			lblFncNum.Text = "Fnc: " & fncI + 1
            txt.ForeColor = Fmla(fncI).color
            txt.Text = Fmla(fncI).Text
            txt.SelectionStart = txt.Text.Length
        Catch
        End Try
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        pnlAbout.Visible = True
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        pnlAbout.Visible = False
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        pnlHelp.Visible = False
    End Sub

    ''' <summary>
    ''' Fills the help panel, using carriage return plus line feed as the line break.
    ''' </summary>
    Private Sub help()
        Dim s As String = Chr(13) & Chr(10)
		txtHelp.Text = "         Graphic Calculator" & s & s
        txtHelp.Text &= "You can use the calculator either as a" & s
        txtHelp.Text &= "regular scientific calculator or as " & s
        txtHelp.Text &= "a graphic calculator. " & s
        txtHelp.Text &= "In order to calculate a regular formula" & s
		txtHelp.Text &= "you enter the data and press calculate." & s
        txtHelp.Text &= "To draw a graph you need to use the X " & s
        txtHelp.Text &= "button to insert X as the variable. " & s
        txtHelp.Text &= "You can draw up to 6 graphs by using" & s
        txtHelp.Text &= "the NEXT and PREV buttons and" & s
        txtHelp.Text &= " entering another function." & s & s
        txtHelp.Text &= "       Viewing The Graph " & s & s
        txtHelp.Text &= "You can choose the viewing area by" & s
        txtHelp.Text &= "draging the pen across the desired" & s
        txtHelp.Text &= "area." & s
        txtHelp.Text &= "To see the value of a point you touch" & s
        txtHelp.Text &= "the screen and the value of the chosen" & s
        txtHelp.Text &= "function will appear." & s
        txtHelp.Text &= "If you choose the option Derivative" & s
        txtHelp.Text &= "then the derivative of the chosen" & s
        txtHelp.Text &= "function will appear in red. " & s
        txtHelp.Text &= "To return the keypad press KEYS." & s
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        pnlHelp.Visible = True
    End Sub
End Class
