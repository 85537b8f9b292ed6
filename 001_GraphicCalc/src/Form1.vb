Imports System.Drawing.Graphics
Imports System.Drawing.Bitmap

Partial Public Class Form1

	Dim Fmla(5) As FMLAtype ' Formulas ----- Fmla(1).text(Formula String).color
	Dim Num(40) As NUMtype ' Array of Numbers ----- Num(1).pri(priority).owned(if have parent print the parent)
	''' <summary>
	''' Opr(i) is the operator to the right of Num(i); the last operand has none.
	''' </summary>
	Dim Opr(40) As Integer ' Array of Opr
	Dim numI As Short ' Num Index
	Dim oprI As Short ' Opr index
	Dim pMAX As Short ' Maximum Priority In Formula
	''' <summary>
	''' Scratch copy refilled from Num on each calcFormula call, so evaluating never alters the
	''' parsed formula.
	''' </summary>
	Dim NumC(20) As NUMtype ' Num to calc
	Dim g As Graphics
	Dim bitmap As Bitmap
	Dim blnGraph As Boolean
	Dim blnBOX As Boolean
	Dim x0, y0 As Single ' Axis origin
	Dim xmin, xmax, ymin, ymax As Single ' Viewing window
	Dim Oxmin, Oxmax, Oymin, Oymax As Single ' Old zoom
	Dim AZxmin, AZxmax, AZymin, AZymax As Single ' Auto zoom
	Dim lastX1, lastX2, lastY1, lastY2 As Short ' Box coordinats where mouse was
	Dim px, py As Short ' Coordinats where mouse was pressed
	Dim zoomx, zoomy As Single ' Zoom x and y
	Dim cvrtDEGREE As Double '  Convert to degree
	Dim blnDerivative As Boolean
	Dim blnIntegral As Boolean
	Dim blnAutoZoom As Boolean
	Dim txtIndex As Short
	Dim fncI As Short
	Dim blnDrag, blnFirstMove As Boolean
	Dim Rect As New Rectangle
	Dim pBox As New Pen(Color.Yellow)

	Public Shared Sub Main()
		Application.Run(New Form1())
	End Sub

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		' The plot is drawn off screen into this bitmap, sized to pDraw once here. pDraw_Paint
		' copies it to the panel.
		bitmap = New Bitmap(pDraw.Size.Width, pDraw.Size.Height)
		g = Graphics.FromImage(bitmap)
		g.FillRectangle(New SolidBrush(Me.BackColor), 0, 0, Me.Size.Width, Me.Size.Height)

	End Sub

End Class
