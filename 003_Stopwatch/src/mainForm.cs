/*
 * A stopwatch and countdown timer form that draws its hours, minutes and seconds as six digit
 * bitmaps loaded from embedded resources, with a text label for the milliseconds. Each tick of
 * stopwatchTimer calls updateStopWatch, which works out the elapsed milliseconds from
 * Environment.TickCount, the ticks kept in bankedTime and a wall-clock correction. It then hands
 * the hours, minutes and seconds to SetLEDDisplay. Start/Stop toggles the timer and banks the run
 * time, and Reset clears it. In countdown mode, reaching the preset stops the watch and can start
 * alarmTimer, which plays a sound file a set number of times. Skin, alarm file, count and interval
 * are read through AppSettingsReader in the constructor and written back on Exit or after the
 * alarm dialog.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Stopwatch
{
	public class mainForm : System.Windows.Forms.Form
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Timer stopwatchTimer;
		private System.Windows.Forms.ContextMenu cMenu;
		private System.Windows.Forms.MenuItem miExit;
		private System.Windows.Forms.Button btnReset;
		private System.Windows.Forms.Button btnStartStop;
		private System.Windows.Forms.Panel paneSettings;
		private System.Windows.Forms.CheckBox cbCountDown;
		private System.Windows.Forms.NumericUpDown nudSeconds;
		private System.Windows.Forms.NumericUpDown nudMinutes;
		private System.Windows.Forms.NumericUpDown nudHours;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem miStandardStyle;
		private System.Windows.Forms.MenuItem miPlainStyle;
		private System.Windows.Forms.MenuItem miCustomStyle;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.PictureBox pbxLED1;
		private System.Windows.Forms.PictureBox pbxLED2;
		private System.Windows.Forms.PictureBox pbxLED3;
		private System.Windows.Forms.PictureBox pbxLED4;
		private System.Windows.Forms.PictureBox pbxLED5;
		private System.Windows.Forms.PictureBox pbxLED6;
		private System.Windows.Forms.PictureBox pbSep1;
		private System.Windows.Forms.Panel paneLED;
		private System.Windows.Forms.PictureBox pbSep2;
		private System.Windows.Forms.PictureBox pbSep4;
		private System.Windows.Forms.PictureBox pbSep3;
		private System.Windows.Forms.PictureBox pbMinLBL;
		private System.Windows.Forms.PictureBox pbHoursLBL;
		private System.Windows.Forms.PictureBox pbSecLBL;
		private System.Windows.Forms.Label lblMillisec;
		private System.Windows.Forms.ListBox lbLapTimes;
		private System.Windows.Forms.Button btnLap;
		private System.Windows.Forms.ContextMenu cmLap;
		private System.Windows.Forms.MenuItem miClearLapTimes;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Timer alarmTimer;
		private System.Windows.Forms.MenuItem miSettings;
		private System.Windows.Forms.MenuItem miAlarm;
		
		/// <summary>
		/// Prefix of the embedded resource names for the current skin; a file name such as "7.bmp"
		/// or "sep.bmp" is appended to it.
		/// </summary>
		private string imgPath;
		/// <summary>
		/// Environment.TickCount at the last Start; elapsed run time is measured from here.
		/// </summary>
		private int	CheckPoint;
		/// <summary>
		/// DateTime.Now.Ticks at the last update, paired with TickPoint2 to find time that the tick
		/// counter missed.
		/// </summary>
		private long CheckPoint2;
		private int TickPoint2;
		/// <summary>
		/// Milliseconds kept from earlier runs plus any wall-clock corrections; it is cleared on
		/// Reset and when a countdown ends.
		/// </summary>
		private double bankedTime;
		/// <summary>
		/// The last formatted time, hh:mm:ss.fff, which is what the Lap button records.
		/// </summary>
		private string timeText;
     	/// <summary>
     	/// The hour, minute and second values now drawn; -1 forces SetLEDDisplay to redraw that
     	/// pair.
     	/// </summary>
     	private int iHour, iMinutes, iSeconds;
		/// <summary>
		/// Ticks of alarmTimer since the last Start, compared with the saved alarm count.
		/// </summary>
		int alarmCount;

		[DllImport("coredll.dll")]		
		protected static extern int PlaySound(string szSound, IntPtr hMod, int flags);

		private AppSettingsReader oAppSR;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.cMenu = new System.Windows.Forms.ContextMenu();
			this.miSettings = new System.Windows.Forms.MenuItem();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.miStandardStyle = new System.Windows.Forms.MenuItem();
			this.miPlainStyle = new System.Windows.Forms.MenuItem();
			this.miCustomStyle = new System.Windows.Forms.MenuItem();
			this.miAlarm = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.miExit = new System.Windows.Forms.MenuItem();
			this.stopwatchTimer = new System.Windows.Forms.Timer();
			this.btnReset = new System.Windows.Forms.Button();
			this.btnStartStop = new System.Windows.Forms.Button();
			this.paneSettings = new System.Windows.Forms.Panel();
			this.label4 = new System.Windows.Forms.Label();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.cbCountDown = new System.Windows.Forms.CheckBox();
			this.nudSeconds = new System.Windows.Forms.NumericUpDown();
			this.nudMinutes = new System.Windows.Forms.NumericUpDown();
			this.nudHours = new System.Windows.Forms.NumericUpDown();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.pbxLED1 = new System.Windows.Forms.PictureBox();
			this.pbxLED2 = new System.Windows.Forms.PictureBox();
			this.pbxLED3 = new System.Windows.Forms.PictureBox();
			this.pbxLED4 = new System.Windows.Forms.PictureBox();
			this.pbxLED5 = new System.Windows.Forms.PictureBox();
			this.pbxLED6 = new System.Windows.Forms.PictureBox();
			this.pbSep1 = new System.Windows.Forms.PictureBox();
			this.paneLED = new System.Windows.Forms.Panel();
			this.lblMillisec = new System.Windows.Forms.Label();
			this.pbHoursLBL = new System.Windows.Forms.PictureBox();
			this.pbSecLBL = new System.Windows.Forms.PictureBox();
			this.pbMinLBL = new System.Windows.Forms.PictureBox();
			this.pbSep4 = new System.Windows.Forms.PictureBox();
			this.pbSep3 = new System.Windows.Forms.PictureBox();
			this.pbSep2 = new System.Windows.Forms.PictureBox();
			this.lbLapTimes = new System.Windows.Forms.ListBox();
			this.cmLap = new System.Windows.Forms.ContextMenu();
			this.miClearLapTimes = new System.Windows.Forms.MenuItem();
			this.btnLap = new System.Windows.Forms.Button();
			this.alarmTimer = new System.Windows.Forms.Timer();
			this.paneSettings.SuspendLayout();
			this.paneLED.SuspendLayout();
			this.SuspendLayout();
			// 
			// cMenu
			// 
			this.cMenu.MenuItems.Add(this.miSettings);
			this.cMenu.MenuItems.Add(this.menuItem2);
			this.cMenu.MenuItems.Add(this.miExit);
			// 
			// miSettings
			// 
			this.miSettings.MenuItems.Add(this.menuItem1);
			this.miSettings.MenuItems.Add(this.miAlarm);
			this.miSettings.Text = "Set";
			// 
			// menuItem1
			// 
			this.menuItem1.MenuItems.Add(this.miStandardStyle);
			this.menuItem1.MenuItems.Add(this.miPlainStyle);
			this.menuItem1.MenuItems.Add(this.miCustomStyle);
			this.menuItem1.Text = "Style";
			// 
			// miStandardStyle
			// 
			this.miStandardStyle.Text = "Green";
			this.miStandardStyle.Click += new System.EventHandler(this.miStandardStyle_Click);
			// 
			// miPlainStyle
			// 
			this.miPlainStyle.Checked = true;
			this.miPlainStyle.Text = "Blue";
			this.miPlainStyle.Click += new System.EventHandler(this.miPlainStyle_Click);
			// 
			// miCustomStyle
			// 
			this.miCustomStyle.Enabled = false;
			this.miCustomStyle.Text = "Custom";
			// 
			// miAlarm
			// 
			this.miAlarm.Text = "Alarm";
			this.miAlarm.Click += new System.EventHandler(this.miAlarm_Click);
			// 
			// menuItem2
			// 
			this.menuItem2.Text = "-";
			// 
			// miExit
			// 
			this.miExit.Text = "Exit";
			this.miExit.Click += new System.EventHandler(this.miExit_Click);
			// 
			// stopwatchTimer
			// 
			this.stopwatchTimer.Tick += new System.EventHandler(this.stopwatchTimer_Tick);
			// 
			// btnReset
			// 
			this.btnReset.Location = new System.Drawing.Point(54, 262);
			this.btnReset.Name = "btnReset";
			this.btnReset.Size = new System.Drawing.Size(45, 29);
			this.btnReset.TabIndex = 6;
			this.btnReset.Text = "Reset";
			this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
			// 
			// btnStartStop
			// 
			this.btnStartStop.Location = new System.Drawing.Point(4, 262);
			this.btnStartStop.Name = "btnStartStop";
			this.btnStartStop.Size = new System.Drawing.Size(45, 29);
			this.btnStartStop.TabIndex = 3;
			this.btnStartStop.Text = "Start";
			this.btnStartStop.Click += new System.EventHandler(this.btnStartStop_Click);
			// 
			// paneSettings
			// 
			this.paneSettings.ContextMenu = this.cMenu;
			this.paneSettings.Controls.Add(this.label4);
			this.paneSettings.Controls.Add(this.splitter1);
			this.paneSettings.Controls.Add(this.cbCountDown);
			this.paneSettings.Controls.Add(this.nudSeconds);
			this.paneSettings.Controls.Add(this.nudMinutes);
			this.paneSettings.Controls.Add(this.nudHours);
			this.paneSettings.Controls.Add(this.label3);
			this.paneSettings.Controls.Add(this.label2);
			this.paneSettings.Controls.Add(this.label1);
			this.paneSettings.Location = new System.Drawing.Point(0, 119);
			this.paneSettings.Name = "paneSettings";
			this.paneSettings.Size = new System.Drawing.Size(240, 80);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(111, 59);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(68, 20);
			this.label4.Text = "Lap Times";
			// 
			// splitter1
			// 
			this.splitter1.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(64)), ((System.Byte)(64)), ((System.Byte)(64)));
			this.splitter1.Dock = System.Windows.Forms.DockStyle.Top;
			this.splitter1.Location = new System.Drawing.Point(0, 0);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(240, 2);
			// 
			// cbCountDown
			// 
			this.cbCountDown.Location = new System.Drawing.Point(7, 57);
			this.cbCountDown.Name = "cbCountDown";
			this.cbCountDown.Size = new System.Drawing.Size(122, 20);
			this.cbCountDown.TabIndex = 23;
			this.cbCountDown.Text = "Count Down";
			// 
			// nudSeconds
			// 
			this.nudSeconds.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(192)));
			this.nudSeconds.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Regular);
			this.nudSeconds.Location = new System.Drawing.Point(181, 22);
			this.nudSeconds.Maximum = new System.Decimal(new int[] {
																	   59,
																	   0,
																	   0,
																	   0});
			this.nudSeconds.Name = "nudSeconds";
			this.nudSeconds.Size = new System.Drawing.Size(55, 24);
			this.nudSeconds.TabIndex = 19;
			// 
			// nudMinutes
			// 
			this.nudMinutes.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(192)));
			this.nudMinutes.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Regular);
			this.nudMinutes.Location = new System.Drawing.Point(95, 22);
			this.nudMinutes.Maximum = new System.Decimal(new int[] {
																	   59,
																	   0,
																	   0,
																	   0});
			this.nudMinutes.Name = "nudMinutes";
			this.nudMinutes.Size = new System.Drawing.Size(55, 24);
			this.nudMinutes.TabIndex = 18;
			// 
			// nudHours
			// 
			this.nudHours.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(255)), ((System.Byte)(255)), ((System.Byte)(192)));
			this.nudHours.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Regular);
			this.nudHours.Location = new System.Drawing.Point(5, 22);
			this.nudHours.Maximum = new System.Decimal(new int[] {
																	 23,
																	 0,
																	 0,
																	 0});
			this.nudHours.Name = "nudHours";
			this.nudHours.Size = new System.Drawing.Size(55, 24);
			this.nudHours.TabIndex = 17;
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(182, 5);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(54, 20);
			this.label3.Text = "Seconds";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(96, 5);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(54, 20);
			this.label2.Text = "Minutes";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(6, 5);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(54, 20);
			this.label1.Text = "Hours";
			// 
			// pbxLED1
			// 
			this.pbxLED1.Location = new System.Drawing.Point(3, 11);
			this.pbxLED1.Name = "pbxLED1";
			this.pbxLED1.Size = new System.Drawing.Size(30, 46);
			this.pbxLED1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// pbxLED2
			// 
			this.pbxLED2.Location = new System.Drawing.Point(38, 11);
			this.pbxLED2.Name = "pbxLED2";
			this.pbxLED2.Size = new System.Drawing.Size(30, 46);
			this.pbxLED2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// pbxLED3
			// 
			this.pbxLED3.Location = new System.Drawing.Point(84, 11);
			this.pbxLED3.Name = "pbxLED3";
			this.pbxLED3.Size = new System.Drawing.Size(30, 46);
			this.pbxLED3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// pbxLED4
			// 
			this.pbxLED4.Location = new System.Drawing.Point(119, 11);
			this.pbxLED4.Name = "pbxLED4";
			this.pbxLED4.Size = new System.Drawing.Size(30, 46);
			this.pbxLED4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// pbxLED5
			// 
			this.pbxLED5.Location = new System.Drawing.Point(165, 11);
			this.pbxLED5.Name = "pbxLED5";
			this.pbxLED5.Size = new System.Drawing.Size(30, 46);
			this.pbxLED5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// pbxLED6
			// 
			this.pbxLED6.Location = new System.Drawing.Point(200, 11);
			this.pbxLED6.Name = "pbxLED6";
			this.pbxLED6.Size = new System.Drawing.Size(30, 46);
			this.pbxLED6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			// 
			// pbSep1
			// 
			this.pbSep1.Location = new System.Drawing.Point(71, 22);
			this.pbSep1.Name = "pbSep1";
			this.pbSep1.Size = new System.Drawing.Size(10, 11);
			// 
			// paneLED
			// 
			this.paneLED.BackColor = System.Drawing.Color.Black;
			this.paneLED.Controls.Add(this.lblMillisec);
			this.paneLED.Controls.Add(this.pbHoursLBL);
			this.paneLED.Controls.Add(this.pbSecLBL);
			this.paneLED.Controls.Add(this.pbMinLBL);
			this.paneLED.Controls.Add(this.pbSep4);
			this.paneLED.Controls.Add(this.pbSep3);
			this.paneLED.Controls.Add(this.pbSep2);
			this.paneLED.Controls.Add(this.pbSep1);
			this.paneLED.Controls.Add(this.pbxLED6);
			this.paneLED.Controls.Add(this.pbxLED5);
			this.paneLED.Controls.Add(this.pbxLED4);
			this.paneLED.Controls.Add(this.pbxLED3);
			this.paneLED.Controls.Add(this.pbxLED2);
			this.paneLED.Controls.Add(this.pbxLED1);
			this.paneLED.Location = new System.Drawing.Point(0, 6);
			this.paneLED.Name = "paneLED";
			this.paneLED.Size = new System.Drawing.Size(240, 111);
			// 
			// lblMillisec
			// 
			this.lblMillisec.BackColor = System.Drawing.SystemColors.ControlText;
			this.lblMillisec.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold);
			this.lblMillisec.ForeColor = System.Drawing.SystemColors.Window;
			this.lblMillisec.Location = new System.Drawing.Point(143, 83);
			this.lblMillisec.Name = "lblMillisec";
			this.lblMillisec.Size = new System.Drawing.Size(86, 20);
			this.lblMillisec.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// pbHoursLBL
			// 
			this.pbHoursLBL.Location = new System.Drawing.Point(11, 61);
			this.pbHoursLBL.Name = "pbHoursLBL";
			this.pbHoursLBL.Size = new System.Drawing.Size(54, 17);
			// 
			// pbSecLBL
			// 
			this.pbSecLBL.Location = new System.Drawing.Point(165, 61);
			this.pbSecLBL.Name = "pbSecLBL";
			this.pbSecLBL.Size = new System.Drawing.Size(64, 17);
			// 
			// pbMinLBL
			// 
			this.pbMinLBL.Location = new System.Drawing.Point(84, 61);
			this.pbMinLBL.Name = "pbMinLBL";
			this.pbMinLBL.Size = new System.Drawing.Size(64, 17);
			// 
			// pbSep4
			// 
			this.pbSep4.BackColor = System.Drawing.Color.Black;
			this.pbSep4.Location = new System.Drawing.Point(152, 39);
			this.pbSep4.Name = "pbSep4";
			this.pbSep4.Size = new System.Drawing.Size(10, 11);
			// 
			// pbSep3
			// 
			this.pbSep3.Location = new System.Drawing.Point(152, 22);
			this.pbSep3.Name = "pbSep3";
			this.pbSep3.Size = new System.Drawing.Size(10, 11);
			// 
			// pbSep2
			// 
			this.pbSep2.BackColor = System.Drawing.Color.Black;
			this.pbSep2.Location = new System.Drawing.Point(71, 39);
			this.pbSep2.Name = "pbSep2";
			this.pbSep2.Size = new System.Drawing.Size(10, 11);
			// 
			// lbLapTimes
			// 
			this.lbLapTimes.ContextMenu = this.cmLap;
			this.lbLapTimes.Location = new System.Drawing.Point(109, 200);
			this.lbLapTimes.Name = "lbLapTimes";
			this.lbLapTimes.Size = new System.Drawing.Size(129, 44);
			this.lbLapTimes.TabIndex = 9;
			// 
			// cmLap
			// 
			this.cmLap.MenuItems.Add(this.miClearLapTimes);
			// 
			// miClearLapTimes
			// 
			this.miClearLapTimes.Text = "Clear";
			this.miClearLapTimes.Click += new System.EventHandler(this.miClearLapTimes_Click);
			// 
			// btnLap
			// 
			this.btnLap.Enabled = false;
			this.btnLap.Location = new System.Drawing.Point(193, 262);
			this.btnLap.Name = "btnLap";
			this.btnLap.Size = new System.Drawing.Size(45, 29);
			this.btnLap.TabIndex = 10;
			this.btnLap.Text = "Lap";
			this.btnLap.Click += new System.EventHandler(this.btnLap_Click);
			// 
			// alarmTimer
			// 
			this.alarmTimer.Interval = 1000;
			this.alarmTimer.Tick += new System.EventHandler(this.alarmTimer_Tick);
			// 
			// mainForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.AutoScroll = true;
			this.ClientSize = new System.Drawing.Size(240, 294);
			this.ContextMenu = this.cMenu;
			this.Controls.Add(this.btnLap);
			this.Controls.Add(this.lbLapTimes);
			this.Controls.Add(this.btnReset);
			this.Controls.Add(this.btnStartStop);
			this.Controls.Add(this.paneSettings);
			this.Controls.Add(this.paneLED);
			this.KeyPreview = true;
			this.Name = "mainForm";
			this.Text = "Stopwatch ";
			this.GotFocus += new System.EventHandler(this.mainForm_GotFocus);
			this.Activated += new System.EventHandler(this.mainForm_GotFocus);
			this.paneSettings.ResumeLayout(false);
			this.paneLED.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion // Windows Form Designer generated code
		
		static void Main()
		{
			Application.Run(new mainForm());
		}

		/// <summary>
		/// While true, updateStopWatch counts no elapsed time, so the display shows only the
		/// preset.
		/// </summary>
		private bool isReset = true;
		public mainForm()
		{
			InitializeComponent();
			this.Text += Stopwatch.Properties.Resources.fgVersion;

			oAppSR = new AppSettingsReader();
			oAppSR.LoadSettings();

			// The skinType setting picks the resource folder, so "0" gives the Type0 prefix.
			imgPath = "Stopwatch.Resources.Type"+oAppSR.skinType+".";

			// Any skin value other than "0" leaves the designer's default, with Blue checked.
			if (oAppSR.skinType.Equals("0")) { 
				this.miStandardStyle.Checked = true;
				this.miPlainStyle.Checked = this.miCustomStyle.Checked = false;
			}

			pbSep1.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "sep.bmp"));
			// The four separators share one bitmap object.
			pbSep2.Image = pbSep3.Image = pbSep4.Image = pbSep1.Image;
			pbHoursLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "hour.bmp"));
			pbMinLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "min.bmp"));
			pbSecLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "sec.bmp"));

            // With the cache at -1, the call below draws all six digits even though they are zero.
            iHour = iMinutes = iSeconds = -1;
			SetLEDDisplay(0,0,0);	
		}
		
		# region STOPWATCH STUFFS
		/// <summary>
		/// Redraws only the digit pairs whose value changed since the last call, using the cached
		/// iHour, iMinutes and iSeconds. A single-digit value is padded with a leading "0.bmp", so
		/// 7 loads 0.bmp then 7.bmp. Each digit image is the resource imgPath + character + ".bmp";
		/// the images it replaces are disposed.
		/// </summary>
		private void SetLEDDisplay(int h, int m, int s)
		{
			char[] hDigits = h.ToString().ToCharArray(); 
			char[] mDigits = m.ToString().ToCharArray(); 
			char[] sDigits = s.ToString().ToCharArray(); 

			if ( h != iHour ) {
				// The pair is always assigned together, so checking the first box is enough before
				// both old bitmaps are disposed.
				if (pbxLED1.Image != null) { pbxLED1.Image.Dispose(); pbxLED2.Image.Dispose(); }
				if (hDigits.Length > 1) {
					pbxLED1.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + hDigits[0] + ".bmp"));
					pbxLED2.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + hDigits[1] + ".bmp"));					
				} else {
					pbxLED1.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "0.bmp"));
					pbxLED2.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + hDigits[0] + ".bmp"));
				}
				iHour = h;
			}

			if ( m != iMinutes ) {
				if (pbxLED3.Image != null) { pbxLED3.Image.Dispose(); pbxLED4.Image.Dispose(); }
				if (mDigits.Length > 1) {
					pbxLED3.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + mDigits[0] + ".bmp"));
					pbxLED4.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + mDigits[1] + ".bmp"));
				} else {
					pbxLED3.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "0.bmp"));
					pbxLED4.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + mDigits[0] + ".bmp"));
				}
				iMinutes = m;
			}

			if ( s != iSeconds ) {
				if (pbxLED5.Image != null) { pbxLED5.Image.Dispose(); pbxLED6.Image.Dispose(); }
				if (sDigits.Length > 1) {
					pbxLED5.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + sDigits[0] + ".bmp"));
					pbxLED6.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + sDigits[1] + ".bmp"));
				} else {
					pbxLED5.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "0.bmp"));
					pbxLED6.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + sDigits[0] + ".bmp"));
				}
				iSeconds = s;
			}
		}


		private void updateStopWatch()
		{
			double		currentTime = 0;
			double		alarmTime = 0;
			TimeSpan	span;
			string		milliSec;
			int h,m,s;

			if (!isReset) {
				// get the passed time.
				int TimeNow = Environment.TickCount;

				// the drift is only counted if the time difference
				// is more than 1 second: the wall-clock time that
				// the tick counter missed, as when the device sleeps.
				
    			long ticksNow = DateTime.Now.Ticks;

				// _spanCurrent is the wall-clock time since the last update. When it exceeds one
				// second, the amount by which it outran the tick counter goes into bankedTime.
				// Example: wall clock 10000 ms and ticks 200 ms gives bankedTime += 9800.
				TimeSpan _spanCurrent = TimeSpan.FromTicks(ticksNow - CheckPoint2);									
					if (_spanCurrent.TotalSeconds > 1) {
					bankedTime += _spanCurrent.TotalMilliseconds - (TimeNow - TickPoint2);
				}
				// The reference points move on every update, so each correction covers only the
				// gap since the previous tick.
				CheckPoint2 = ticksNow;
				TickPoint2 = TimeNow;
				
				// Elapsed run time is the ticks since the last Start plus the total kept from
				// earlier runs in bankedTime.
				currentTime = TimeNow - CheckPoint + bankedTime;
			}			

			if (cbCountDown.Checked) {
				// The preset in milliseconds is subtracted, so alarmTime is negative while time
				// remains. Example: a 1:30 preset is 90000; after 20000 ms, alarmTime is -70000.
				alarmTime = currentTime - ((int)nudSeconds.Value*1000 + (int)nudMinutes.Value*60*1000 + (int)nudHours.Value*3600*1000);

				// When the countdown is reached, the controls go back to the stopped state and the
				// counters are cleared here, without going through btnStartStop_Click, so nothing
				// is banked.
				if (alarmTime >= 0) { 
					currentTime = 0;
					btnStartStop.Text = "Start";
					btnReset.Enabled = true;
					stopwatchTimer.Enabled = false;
					cbCountDown.Enabled = true;
					this.btnLap.Enabled = false;
					this.miCustomStyle.Enabled = this.miExit.Enabled = this.miStandardStyle.Enabled = this.miPlainStyle.Enabled = true;
					
					bankedTime = 0;
					CheckPoint = 0;
					// stop, reset and play the sound
					if (oAppSR.alarmMode.Equals("On")) {
						// The interval is stored as text; int.Parse throws if it is not a whole
						// number.
						this.alarmTimer.Interval = int.Parse(oAppSR.alarmInterval);
						this.alarmTimer.Enabled = true;
					}
				}
				else currentTime = alarmTime;
			}

			// A negative value gives negative components. Example: -70000 ms has Minutes -1 and
			// Seconds -10, which are negated below to show 00:01:10.
			span = TimeSpan.FromMilliseconds(currentTime);

			if (cbCountDown.Checked) { 
				h = -span.Hours;
				m = -span.Minutes;
				s = -span.Seconds;

				milliSec =  String.Format("{0:000}", -span.Milliseconds);
				timeText = String.Format("{0:00}:{1:00}:{2:00}.{3:000}",
					-span.Hours,
					-span.Minutes,
					-span.Seconds,
					-span.Milliseconds);
			} else {
				// The preset is added to the elapsed time, so seconds carry into minutes and
				// minutes into hours.
				span += new TimeSpan((int)nudHours.Value, (int)nudMinutes.Value, (int)nudSeconds.Value);
				h = span.Hours;
				m = span.Minutes;
				s = span.Seconds;

				milliSec =  String.Format("{0:000}", span.Milliseconds);
				timeText = String.Format("{0:00}:{1:00}:{2:00}.{3:000}",
					span.Hours,
					span.Minutes,
					span.Seconds,
					span.Milliseconds);
			}

			// Only the digit pairs that changed are redrawn, but the millisecond label is set on
			// every call.
			SetLEDDisplay(h,m,s);
			lblMillisec.Text = milliSec;
		}
					
		#endregion

		/// <summary>
		/// The branch is chosen by the timer's state before the toggle at the end of the method.
		/// </summary>
		private void btnStartStop_Click(object sender, System.EventArgs e)
		{
			// start menu has been pushed
			if (!this.stopwatchTimer.Enabled) { 
		
				// The wall-clock and tick reference points are taken together, so the first drift
				// check starts from the same moment.
				CheckPoint2 = DateTime.Now.Ticks;
				
				alarmCount = 0;
				CheckPoint = System.Environment.TickCount;
				TickPoint2 = CheckPoint;

				// While running, Reset, the countdown box, the style items and Exit are disabled,
				// so the skin and mode cannot change mid-run.
				this.btnReset.Enabled = false;
				this.cbCountDown.Enabled = false;
				this.btnLap.Enabled = true;
				
				this.miCustomStyle.Enabled = this.miExit.Enabled = this.miStandardStyle.Enabled = this.miPlainStyle.Enabled = false;
				this.btnStartStop.Text="Stop";
				this.isReset = false;

			} else	{ 
				//stop menu has been pushed		
				this.btnStartStop.Text="Start";
				this.btnReset.Enabled = true;
				this.cbCountDown.Enabled = true;
				this.btnLap.Enabled = false;
			
				this.miCustomStyle.Enabled = this.miExit.Enabled = this.miStandardStyle.Enabled = this.miPlainStyle.Enabled = true;
				// This banks the time of the run that just ended, so a later Start continues from
				// here. Example: a 5000 ms run added to 2000 ms already banked leaves bankedTime at
				// 7000.
				bankedTime = System.Environment.TickCount - CheckPoint + bankedTime;
			}
			
			// The toggle comes after both branches, so Start enables the timer and Stop disables
			// it.
			this.stopwatchTimer.Enabled = !(this.stopwatchTimer.Enabled);
		}

		private void stopwatchTimer_Tick(object sender, System.EventArgs e)
		{
			this.updateStopWatch();
		}

		/// <summary>
		/// Reset can only be clicked while stopped. It zeroes the time, redraws once and clears the
		/// laps, and isReset stays set until the next Start.
		/// </summary>
		private void btnReset_Click(object sender, System.EventArgs e)
		{
			this.isReset = true;
			this.bankedTime = 0;
			this.CheckPoint = 0;
			this.updateStopWatch();
			this.lbLapTimes.Items.Clear();
		}

		private void miExit_Click(object sender, System.EventArgs e)
		{		
			// The skin choice and alarm settings are written out before the application exits.
			saveSettings();
			Application.Exit();
		}

		/// <summary>
		/// Wired to both GotFocus and Activated. When the form is at the origin, Top+Bottom is its
		/// height and Left+Right its width, so this picks the portrait or landscape layout; if they
		/// are equal, nothing moves.
		/// </summary>
		private void mainForm_GotFocus(object sender, System.EventArgs e)
		{
			
			int h = this.Bottom+this.Top;
			int w = this.Left+this.Right;

			if (h > w) {
				// portrait
				paneLED.Location = new System.Drawing.Point(0, 6);
				paneSettings.Location = new System.Drawing.Point(0, 119);
				btnStartStop.Location = new System.Drawing.Point(4, 262);
				btnReset.Location = new System.Drawing.Point(54, 262);
				btnLap.Location = new System.Drawing.Point(193, 262);

				this.label4.Visible = true;
				this.lbLapTimes.Visible = true;

			} else if (h < w) {
				// landscape
				
				paneLED.Location = new System.Drawing.Point(40, 6);
				paneSettings.Location = new System.Drawing.Point(40, 119);
				btnStartStop.Location = new System.Drawing.Point(145, 179);
				btnReset.Location = new System.Drawing.Point(195, 179);
				btnLap.Location = new System.Drawing.Point(245, 179);

				// In landscape the lap list and its label are hidden to make room.
				this.label4.Visible = false;
				this.lbLapTimes.Visible = false;

			}
		}

		/// <summary>
		/// Switches to the Type0 images, then forces a full digit redraw and runs Reset, which also
		/// clears the lap times.
		/// </summary>
		private void miStandardStyle_Click(object sender, System.EventArgs e)
		{	
			this.miStandardStyle.Checked = true;
			this.miPlainStyle.Checked = this.miCustomStyle.Checked = false;
			this.imgPath = "Stopwatch.Resources.Type0.";
			pbSep1.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "sep.bmp"));
			pbSep2.Image = pbSep3.Image = pbSep4.Image = pbSep1.Image;
			pbHoursLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "hour.bmp"));
			pbMinLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "min.bmp"));
			pbSecLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "sec.bmp"));
			this.paneLED.BackColor = Color.FromArgb(0, 0, 0);

            iHour = iMinutes = iSeconds = -1;
            this.SetLEDDisplay(0, 0, 0);
			this.btnReset_Click(sender,e);
		}

		/// <summary>
		/// Same as the Green handler, but with the Type1 prefix.
		/// </summary>
		private void miPlainStyle_Click(object sender, System.EventArgs e)
		{
			this.miPlainStyle.Checked = true;
			this.miStandardStyle.Checked = this.miCustomStyle.Checked = false;
			this.imgPath = "Stopwatch.Resources.Type1.";
			pbSep1.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "sep.bmp"));
			pbSep2.Image = pbSep3.Image = pbSep4.Image = pbSep1.Image;
			pbHoursLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "hour.bmp"));
			pbMinLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "min.bmp"));
			pbSecLBL.Image = new Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(imgPath + "sec.bmp"));
			this.paneLED.BackColor = Color.FromArgb(0, 0, 0);

            iHour = iMinutes = iSeconds = -1;
            this.SetLEDDisplay(0, 0, 0);
			this.btnReset_Click(sender,e);
		}


		private void btnLap_Click(object sender, System.EventArgs e)
		{
			// The newest lap goes to the top, using the text from the last timer tick rather than
			// a fresh reading.
			this.lbLapTimes.Items.Insert(0, this.timeText);
		}

		private void miClearLapTimes_Click(object sender, System.EventArgs e)
		{
			this.lbLapTimes.Items.Clear();
		}

		/// <summary>
		/// Green is saved as "0" and anything else as "1", matching the prefix test in the
		/// constructor.
		/// </summary>
		private void saveSettings() {
			if (this.miStandardStyle.Checked) {
				oAppSR.skinType = "0";
			} else {
				oAppSR.skinType = "1";
			}	
			oAppSR.SaveSettings();


		}

		protected void notifyUser()
		{
			// SND_ASYNC makes the call return at once, so the UI thread is not blocked while the
			// sound plays.
			PlaySound(oAppSR.alarmFile, IntPtr.Zero, 0x00020001); // SND_FILENAME | SND_ASYNC
		}
		
		private void alarmTimer_Tick(object sender, System.EventArgs e)
		{
			// The alarm plays the saved count of times, with ticks at least the saved interval
			// apart, and then the timer turns itself off. alarmCount is cleared again on Start.
			if ( alarmCount < int.Parse(oAppSR.alarmCount))
				notifyUser();
			else
				this.alarmTimer.Enabled = false;

			// The count keeps rising after the timer stops. Example: with a saved count of 3,
			// ticks 0, 1 and 2 play and tick 3 disables the timer; the first sound comes one
			// interval after the countdown ends.
			alarmCount ++;
		}

		/// <summary>
		/// The dialog is filled from the text settings, which are parsed to numbers. They are
		/// written back as text only on OK, and the dialog is disposed either way.
		/// </summary>
		private void miAlarm_Click(object sender, System.EventArgs e)
		{
			settingsForm settingsDialog = new settingsForm();
	
			settingsDialog.alarmFile = this.oAppSR.alarmFile;
			settingsDialog.alarmOn = oAppSR.alarmMode.Equals("On");
			settingsDialog.alarmCount = int.Parse(oAppSR.alarmCount);
			settingsDialog.alarmInterval = int.Parse(oAppSR.alarmInterval);

			
			if (settingsDialog.ShowDialog() == DialogResult.OK) { 
                
				this.Hourglass(true);
				
				oAppSR.alarmFile = settingsDialog.alarmFile;
				oAppSR.alarmMode = (settingsDialog.alarmOn) ? "On": "Off" ;
				oAppSR.alarmInterval = settingsDialog.alarmInterval.ToString();
				oAppSR.alarmCount = settingsDialog.alarmCount.ToString();

				// saveSettings also writes the current skin before saving all settings.
				saveSettings();

				this.Hourglass(false);
			}
			settingsDialog.Dispose();
		}

		/// <summary>
		/// Sets the wait cursor while the settings are saved and restores the default cursor
		/// afterwards.
		/// </summary>
		private void Hourglass(bool Show)
		{
			if (Show) 				
				Cursor.Current = Cursors.WaitCursor;
			else
				Cursor.Current = Cursors.Default;
		}
		
	}
}
