Partial Public Class Form1
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)
	End Sub

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents B1 As System.Windows.Forms.Button
	Friend WithEvents B2 As System.Windows.Forms.Button
	Friend WithEvents B3 As System.Windows.Forms.Button
	Friend WithEvents B4 As System.Windows.Forms.Button
	Friend WithEvents B5 As System.Windows.Forms.Button
	Friend WithEvents B6 As System.Windows.Forms.Button
	Friend WithEvents B7 As System.Windows.Forms.Button
	Friend WithEvents B8 As System.Windows.Forms.Button
	Friend WithEvents B9 As System.Windows.Forms.Button
	Friend WithEvents B0 As System.Windows.Forms.Button
	Friend WithEvents txt As System.Windows.Forms.TextBox
	Friend WithEvents Bbs As System.Windows.Forms.Button
	Friend WithEvents Bperiod As System.Windows.Forms.Button
	Friend WithEvents Badd As System.Windows.Forms.Button
	Friend WithEvents Bmin As System.Windows.Forms.Button
	Friend WithEvents Bmultiply As System.Windows.Forms.Button
	Friend WithEvents Bdivide As System.Windows.Forms.Button
	Friend WithEvents Button4 As System.Windows.Forms.Button
	Friend WithEvents Bclear As System.Windows.Forms.Button
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents Bcalc As System.Windows.Forms.Button
	Friend WithEvents Bkeys As System.Windows.Forms.Button
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents Button5 As System.Windows.Forms.Button
	Friend WithEvents Button6 As System.Windows.Forms.Button
	Friend WithEvents Button7 As System.Windows.Forms.Button
	Friend WithEvents Button8 As System.Windows.Forms.Button
	Friend WithEvents Button9 As System.Windows.Forms.Button
	Friend WithEvents pDraw As System.Windows.Forms.Panel
	Friend WithEvents lblX As System.Windows.Forms.Label
	Friend WithEvents lblY As System.Windows.Forms.Label
	Friend WithEvents bZoomOut As System.Windows.Forms.Button
	Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
	Friend WithEvents mnuDEGREE As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents txtMinX As System.Windows.Forms.TextBox
	Friend WithEvents txtMaxX As System.Windows.Forms.TextBox
	Friend WithEvents txtMinY As System.Windows.Forms.TextBox
	Friend WithEvents txtMaxY As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents bCLOSEZOOMPANEL As System.Windows.Forms.Button
	Friend WithEvents lblF As System.Windows.Forms.Label
	Friend WithEvents BlastZoom As System.Windows.Forms.Button
	Friend WithEvents pnlZOOM As System.Windows.Forms.Panel
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents btnAutoZoom As System.Windows.Forms.Button
	Friend WithEvents btnMore As System.Windows.Forms.Button
	Friend WithEvents btnNextFnc As System.Windows.Forms.Button
	Friend WithEvents btnPREVfnc As System.Windows.Forms.Button
	Friend WithEvents pnlAbout As System.Windows.Forms.Panel
	Friend WithEvents Button10 As System.Windows.Forms.Button
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
	Friend WithEvents lblFncNum As System.Windows.Forms.Label
	Friend WithEvents pnlHelp As System.Windows.Forms.Panel
	Friend WithEvents txtHelp As System.Windows.Forms.TextBox
	Friend WithEvents Button11 As System.Windows.Forms.Button
	Friend WithEvents Label10 As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuDEGREE = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.txt = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnMore = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Bcalc = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Bdivide = New System.Windows.Forms.Button
        Me.Bmultiply = New System.Windows.Forms.Button
        Me.Bmin = New System.Windows.Forms.Button
        Me.Bperiod = New System.Windows.Forms.Button
        Me.Badd = New System.Windows.Forms.Button
        Me.Bclear = New System.Windows.Forms.Button
        Me.Bbs = New System.Windows.Forms.Button
        Me.B0 = New System.Windows.Forms.Button
        Me.B9 = New System.Windows.Forms.Button
        Me.B8 = New System.Windows.Forms.Button
        Me.B7 = New System.Windows.Forms.Button
        Me.B6 = New System.Windows.Forms.Button
        Me.B5 = New System.Windows.Forms.Button
        Me.B4 = New System.Windows.Forms.Button
        Me.B3 = New System.Windows.Forms.Button
        Me.B2 = New System.Windows.Forms.Button
        Me.B1 = New System.Windows.Forms.Button
        Me.lblFncNum = New System.Windows.Forms.Label
        Me.Bkeys = New System.Windows.Forms.Button
        Me.pDraw = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.bCLOSEZOOMPANEL = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtMaxY = New System.Windows.Forms.TextBox
        Me.txtMinY = New System.Windows.Forms.TextBox
        Me.txtMaxX = New System.Windows.Forms.TextBox
        Me.txtMinX = New System.Windows.Forms.TextBox
        Me.pnlZOOM = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnAutoZoom = New System.Windows.Forms.Button
        Me.bZoomOut = New System.Windows.Forms.Button
        Me.BlastZoom = New System.Windows.Forms.Button
        Me.lblY = New System.Windows.Forms.Label
        Me.lblX = New System.Windows.Forms.Label
        Me.lblF = New System.Windows.Forms.Label
        Me.btnNextFnc = New System.Windows.Forms.Button
        Me.btnPREVfnc = New System.Windows.Forms.Button
        Me.pnlAbout = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Button10 = New System.Windows.Forms.Button
        Me.pnlHelp = New System.Windows.Forms.Panel
        Me.Button11 = New System.Windows.Forms.Button
        Me.txtHelp = New System.Windows.Forms.TextBox
        MainMenu1.MenuItems.Add(Me.MenuItem1)
        MainMenu1.MenuItems.Add(Me.mnuDEGREE)
        MainMenu1.MenuItems.Add(Me.MenuItem5)
        MenuItem1.MenuItems.Add(Me.MenuItem2)
        MenuItem1.MenuItems.Add(Me.MenuItem3)
        MenuItem1.Text = "Options"
        MenuItem2.Text = "Zoom Area"
        MenuItem3.Text = "Derivative"
        mnuDEGREE.Text = "Deg"
        MenuItem5.MenuItems.Add(Me.MenuItem6)
        MenuItem5.MenuItems.Add(Me.MenuItem7)
        MenuItem5.Text = "Help"
        MenuItem6.Text = "Help"
        MenuItem7.Text = "About"
        txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        txt.Location = New System.Drawing.Point(24, 0)
        txt.Multiline = True
        txt.Size = New System.Drawing.Size(176, 40)
        txt.Text = ""
        Panel1.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(128, Byte))
        Panel1.Controls.Add(Me.btnMore)
        Panel1.Controls.Add(Me.Button9)
        Panel1.Controls.Add(Me.Button8)
        Panel1.Controls.Add(Me.Button7)
        Panel1.Controls.Add(Me.Button6)
        Panel1.Controls.Add(Me.Button5)
        Panel1.Controls.Add(Me.Button3)
        Panel1.Controls.Add(Me.Bcalc)
        Panel1.Controls.Add(Me.Button2)
        Panel1.Controls.Add(Me.Button1)
        Panel1.Controls.Add(Me.Button4)
        Panel1.Controls.Add(Me.Bdivide)
        Panel1.Controls.Add(Me.Bmultiply)
        Panel1.Controls.Add(Me.Bmin)
        Panel1.Controls.Add(Me.Bperiod)
        Panel1.Controls.Add(Me.Badd)
        Panel1.Controls.Add(Me.Bclear)
        Panel1.Controls.Add(Me.Bbs)
        Panel1.Controls.Add(Me.B0)
        Panel1.Controls.Add(Me.B9)
        Panel1.Controls.Add(Me.B8)
        Panel1.Controls.Add(Me.B7)
        Panel1.Controls.Add(Me.B6)
        Panel1.Controls.Add(Me.B5)
        Panel1.Controls.Add(Me.B4)
        Panel1.Controls.Add(Me.B3)
        Panel1.Controls.Add(Me.B2)
        Panel1.Controls.Add(Me.B1)
        Panel1.Location = New System.Drawing.Point(256, 8)
        Panel1.Size = New System.Drawing.Size(256, 272)
        btnMore.Location = New System.Drawing.Point(176, 224)
        btnMore.Size = New System.Drawing.Size(48, 32)
        btnMore.Text = "More"
        Button9.Location = New System.Drawing.Point(176, 192)
        Button9.Size = New System.Drawing.Size(48, 32)
        Button9.Text = "ln"
        Button8.Location = New System.Drawing.Point(176, 160)
        Button8.Size = New System.Drawing.Size(48, 32)
        Button8.Text = "log"
        Button7.Location = New System.Drawing.Point(176, 128)
        Button7.Size = New System.Drawing.Size(48, 32)
        Button7.Text = "tan"
        Button6.Location = New System.Drawing.Point(176, 96)
        Button6.Size = New System.Drawing.Size(48, 32)
        Button6.Text = "cos"
        Button5.Location = New System.Drawing.Point(176, 64)
        Button5.Size = New System.Drawing.Size(48, 32)
        Button5.Text = "sin"
        Button3.Location = New System.Drawing.Point(96, 160)
        Button3.Size = New System.Drawing.Size(32, 32)
        Button3.Text = "^"
        Bcalc.Location = New System.Drawing.Point(32, 224)
        Bcalc.Size = New System.Drawing.Size(96, 32)
        Bcalc.Text = "Calculate"
        Button2.Location = New System.Drawing.Point(96, 192)
        Button2.Size = New System.Drawing.Size(32, 32)
        Button2.Text = ")"
        Button1.Location = New System.Drawing.Point(64, 192)
        Button1.Size = New System.Drawing.Size(32, 32)
        Button1.Text = "("
        Button4.Location = New System.Drawing.Point(32, 192)
        Button4.Size = New System.Drawing.Size(32, 32)
        Button4.Text = "X"
        Bdivide.Location = New System.Drawing.Point(128, 224)
        Bdivide.Size = New System.Drawing.Size(48, 32)
        Bdivide.Text = "/"
        Bmultiply.Location = New System.Drawing.Point(128, 192)
        Bmultiply.Size = New System.Drawing.Size(48, 32)
        Bmultiply.Text = "*"
        Bmin.Location = New System.Drawing.Point(128, 160)
        Bmin.Size = New System.Drawing.Size(48, 32)
        Bmin.Text = "-"
        Bperiod.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold)
        Bperiod.Location = New System.Drawing.Point(32, 160)
        Bperiod.Size = New System.Drawing.Size(32, 32)
        Bperiod.Text = "."
        Badd.Location = New System.Drawing.Point(128, 128)
        Badd.Size = New System.Drawing.Size(48, 32)
        Badd.Text = "+"
        Bclear.Location = New System.Drawing.Point(128, 96)
        Bclear.Size = New System.Drawing.Size(48, 32)
        Bclear.Text = "Clear"
        Bbs.Location = New System.Drawing.Point(128, 64)
        Bbs.Size = New System.Drawing.Size(48, 32)
        Bbs.Text = "BS"
        B0.Location = New System.Drawing.Point(64, 160)
        B0.Size = New System.Drawing.Size(32, 32)
        B0.Text = "0"
        B9.Location = New System.Drawing.Point(96, 128)
        B9.Size = New System.Drawing.Size(32, 32)
        B9.Text = "9"
        B8.Location = New System.Drawing.Point(64, 128)
        B8.Size = New System.Drawing.Size(32, 32)
        B8.Text = "8"
        B7.Location = New System.Drawing.Point(32, 128)
        B7.Size = New System.Drawing.Size(32, 32)
        B7.Text = "7"
        B6.Location = New System.Drawing.Point(96, 96)
        B6.Size = New System.Drawing.Size(32, 32)
        B6.Text = "6"
        B5.Location = New System.Drawing.Point(64, 96)
        B5.Size = New System.Drawing.Size(32, 32)
        B5.Text = "5"
        B4.Location = New System.Drawing.Point(32, 96)
        B4.Size = New System.Drawing.Size(32, 32)
        B4.Text = "4"
        B3.Location = New System.Drawing.Point(96, 64)
        B3.Size = New System.Drawing.Size(32, 32)
        B3.Text = "3"
        B2.Location = New System.Drawing.Point(64, 64)
        B2.Size = New System.Drawing.Size(32, 32)
        B2.Text = "2"
        B1.Location = New System.Drawing.Point(32, 64)
        B1.Size = New System.Drawing.Size(32, 32)
        B1.Text = "1"
        lblFncNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        lblFncNum.Location = New System.Drawing.Point(203, 40)
        lblFncNum.Size = New System.Drawing.Size(48, 17)
        lblFncNum.Text = "Fnc: 1"
        Bkeys.Location = New System.Drawing.Point(200, 240)
        Bkeys.Size = New System.Drawing.Size(40, 24)
        Bkeys.Text = "Keys"
        Bkeys.Visible = False
        pDraw.Location = New System.Drawing.Point(320, 360)
        pDraw.Size = New System.Drawing.Size(200, 224)
        Panel2.Controls.Add(Me.bCLOSEZOOMPANEL)
        Panel2.Controls.Add(Me.Label4)
        Panel2.Controls.Add(Me.Label3)
        Panel2.Controls.Add(Me.Label2)
        Panel2.Controls.Add(Me.Label1)
        Panel2.Controls.Add(Me.txtMaxY)
        Panel2.Controls.Add(Me.txtMinY)
        Panel2.Controls.Add(Me.txtMaxX)
        Panel2.Controls.Add(Me.txtMinX)
        Panel2.Location = New System.Drawing.Point(24, 96)
        Panel2.Size = New System.Drawing.Size(168, 152)
        Panel2.Visible = False
        bCLOSEZOOMPANEL.Location = New System.Drawing.Point(56, 120)
        bCLOSEZOOMPANEL.Size = New System.Drawing.Size(56, 24)
        bCLOSEZOOMPANEL.Text = "Close"
        Label4.Location = New System.Drawing.Point(88, 56)
        Label4.Size = New System.Drawing.Size(56, 16)
        Label4.Text = "Max Y"
        Label3.Location = New System.Drawing.Point(16, 56)
        Label3.Size = New System.Drawing.Size(56, 16)
        Label3.Text = "Min Y"
        Label2.Location = New System.Drawing.Point(96, 8)
        Label2.Size = New System.Drawing.Size(56, 16)
        Label2.Text = "Max X"
        Label1.Location = New System.Drawing.Point(16, 8)
        Label1.Size = New System.Drawing.Size(56, 16)
        Label1.Text = "Min X"
        txtMaxY.Location = New System.Drawing.Point(88, 72)
        txtMaxY.Size = New System.Drawing.Size(56, 20)
        txtMaxY.Text = ""
        txtMinY.Location = New System.Drawing.Point(16, 72)
        txtMinY.Size = New System.Drawing.Size(56, 20)
        txtMinY.Text = ""
        txtMaxX.Location = New System.Drawing.Point(88, 24)
        txtMaxX.Size = New System.Drawing.Size(56, 20)
        txtMaxX.Text = ""
        txtMinX.Location = New System.Drawing.Point(16, 24)
        txtMinX.Size = New System.Drawing.Size(56, 20)
        txtMinX.Text = ""
        pnlZOOM.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(128, Byte))
        pnlZOOM.Controls.Add(Me.Label5)
        pnlZOOM.Controls.Add(Me.btnAutoZoom)
        pnlZOOM.Controls.Add(Me.bZoomOut)
        pnlZOOM.Controls.Add(Me.BlastZoom)
        pnlZOOM.Location = New System.Drawing.Point(200, 56)
        pnlZOOM.Size = New System.Drawing.Size(40, 120)
        pnlZOOM.Visible = False
        Label5.Location = New System.Drawing.Point(6, 6)
        Label5.Size = New System.Drawing.Size(40, 16)
        Label5.Text = "Zoom"
        btnAutoZoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        btnAutoZoom.Location = New System.Drawing.Point(0, 88)
        btnAutoZoom.Size = New System.Drawing.Size(40, 32)
        btnAutoZoom.Text = "Auto"
        bZoomOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        bZoomOut.Location = New System.Drawing.Point(0, 24)
        bZoomOut.Size = New System.Drawing.Size(40, 32)
        bZoomOut.Text = "Out"
        BlastZoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        BlastZoom.Location = New System.Drawing.Point(0, 56)
        BlastZoom.Size = New System.Drawing.Size(40, 32)
        BlastZoom.Text = "Last"
        lblY.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        lblY.Location = New System.Drawing.Point(0, 13)
        lblY.Size = New System.Drawing.Size(176, 17)
        lblX.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        lblX.Size = New System.Drawing.Size(176, 15)
        lblF.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular)
        lblF.Location = New System.Drawing.Point(0, 26)
        lblF.Size = New System.Drawing.Size(168, 15)
        btnNextFnc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular)
        btnNextFnc.Location = New System.Drawing.Point(200, 0)
        btnNextFnc.Size = New System.Drawing.Size(40, 20)
        btnNextFnc.Text = "Next"
        btnPREVfnc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular)
        btnPREVfnc.Location = New System.Drawing.Point(200, 20)
        btnPREVfnc.Size = New System.Drawing.Size(40, 20)
        btnPREVfnc.Text = "Prev"
        pnlAbout.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(128, Byte))
        pnlAbout.Controls.Add(Me.Label10)
        pnlAbout.Controls.Add(Me.Label9)
        pnlAbout.Controls.Add(Me.Label8)
        pnlAbout.Controls.Add(Me.Label7)
        pnlAbout.Controls.Add(Me.Label6)
        pnlAbout.Controls.Add(Me.PictureBox1)
        pnlAbout.Controls.Add(Me.Button10)
        pnlAbout.Location = New System.Drawing.Point(376, 72)
        pnlAbout.Size = New System.Drawing.Size(256, 272)
        pnlAbout.Visible = False
        Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular)
        Label10.Location = New System.Drawing.Point(16, 128)
        Label10.Size = New System.Drawing.Size(168, 24)
        Label10.Text = "dana@mail.example"
        Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular)
        Label9.Location = New System.Drawing.Point(16, 104)
        Label9.Size = New System.Drawing.Size(128, 24)
        Label9.Text = "12/2004"
        Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular)
        Label8.Location = New System.Drawing.Point(16, 48)
        Label8.Size = New System.Drawing.Size(128, 24)
        Label8.Text = "Israel"
        Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular)
        Label7.Location = New System.Drawing.Point(16, 72)
        Label7.Size = New System.Drawing.Size(128, 24)
        Label7.Text = "Version: 1.1"
        Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular)
        Label6.Location = New System.Drawing.Point(16, 16)
        Label6.Size = New System.Drawing.Size(184, 24)
        Label6.Text = "Written by Dana Fielding"
        PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        PictureBox1.Location = New System.Drawing.Point(40, 200)
        PictureBox1.Size = New System.Drawing.Size(184, 64)
        Button10.Location = New System.Drawing.Point(88, 160)
        Button10.Size = New System.Drawing.Size(72, 32)
        Button10.Text = "Close"
        pnlHelp.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(128, Byte))
        pnlHelp.Controls.Add(Me.Button11)
        pnlHelp.Controls.Add(Me.txtHelp)
        pnlHelp.Location = New System.Drawing.Point(544, 112)
        pnlHelp.Size = New System.Drawing.Size(256, 272)
        pnlHelp.Visible = False
        Button11.Location = New System.Drawing.Point(96, 232)
        Button11.Size = New System.Drawing.Size(56, 32)
        Button11.Text = "Close"
        txtHelp.Multiline = True
        txtHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        txtHelp.Size = New System.Drawing.Size(240, 232)
        txtHelp.Text = ""
        Me.BackColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(128, Byte))
        Me.ClientSize = New System.Drawing.Size(906, 520)
        Me.Controls.Add(Me.pnlHelp)
        Me.Controls.Add(Me.pnlAbout)
        Me.Controls.Add(Me.lblFncNum)
        Me.Controls.Add(Me.btnPREVfnc)
        Me.Controls.Add(Me.btnNextFnc)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.txt)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblF)
        Me.Controls.Add(Me.pnlZOOM)
        Me.Controls.Add(Me.Bkeys)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.lblY)
        Me.Controls.Add(Me.pDraw)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Text = "Graphic Calculator"

    End Sub

End Class
