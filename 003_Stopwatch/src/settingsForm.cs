/*
 * A modal alarm-settings dialog whose four properties read and write its controls directly. The
 * values therefore live only in the controls and last as long as the form. OK and Cancel carry
 * their DialogResult and serve as the accept and cancel buttons, so Enter and Escape close it too.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Stopwatch
{
	/// <summary>
	/// The alarm settings dialog that miAlarm_Click opens. Its fields show the values handed in
	/// and hand back the edited ones.
	/// </summary>
	public class settingsForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox tbAlarmFile;
		private System.Windows.Forms.CheckBox cbAlarmOn;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.NumericUpDown nudAlarmCount;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.NumericUpDown nudAlarmInterval;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;

		public settingsForm()
		{
			InitializeComponent();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.tbAlarmFile = new System.Windows.Forms.TextBox();
			this.cbAlarmOn = new System.Windows.Forms.CheckBox();
			this.label2 = new System.Windows.Forms.Label();
			this.nudAlarmCount = new System.Windows.Forms.NumericUpDown();
			this.label3 = new System.Windows.Forms.Label();
			this.nudAlarmInterval = new System.Windows.Forms.NumericUpDown();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(6, 6);
			this.label1.Size = new System.Drawing.Size(228, 20);
			this.label1.Text = "Alarm File";
			// 
			// tbAlarmFile
			// 
			this.tbAlarmFile.Location = new System.Drawing.Point(6, 26);
			this.tbAlarmFile.Size = new System.Drawing.Size(228, 22);
			// 
			// cbAlarmOn
			// 
			this.cbAlarmOn.Location = new System.Drawing.Point(6, 54);
			this.cbAlarmOn.Size = new System.Drawing.Size(228, 20);
			this.cbAlarmOn.Text = "Alarm On";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(6, 82);
			this.label2.Size = new System.Drawing.Size(110, 20);
			this.label2.Text = "Count";
			// 
			// nudAlarmCount
			// 
			this.nudAlarmCount.Location = new System.Drawing.Point(6, 102);
			this.nudAlarmCount.Size = new System.Drawing.Size(110, 24);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(124, 82);
			this.label3.Size = new System.Drawing.Size(110, 20);
			this.label3.Text = "Interval (ms)";
			// 
			// nudAlarmInterval
			// 
			this.nudAlarmInterval.Location = new System.Drawing.Point(124, 102);
			this.nudAlarmInterval.Maximum = 3600000;
			this.nudAlarmInterval.Minimum = 1;
			this.nudAlarmInterval.Size = new System.Drawing.Size(110, 24);
			// 
			// btnOK
			// 
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Location = new System.Drawing.Point(104, 136);
			this.btnOK.Size = new System.Drawing.Size(60, 29);
			this.btnOK.Text = "OK";
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(170, 136);
			this.btnCancel.Size = new System.Drawing.Size(64, 29);
			this.btnCancel.Text = "Cancel";
			// 
			// settingsForm
			// 
			this.AcceptButton = this.btnOK;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(240, 172);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.tbAlarmFile);
			this.Controls.Add(this.cbAlarmOn);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.nudAlarmCount);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.nudAlarmInterval);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.Text = "Alarm";
		}
		#endregion

		public string alarmFile
		{
			get { return tbAlarmFile.Text; }
			set { tbAlarmFile.Text = value; }
		}

		public bool alarmOn
		{
			get { return cbAlarmOn.Checked; }
			set { cbAlarmOn.Checked = value; }
		}

		/// <summary>
		/// The designer leaves this control at the NumericUpDown default range of 0 to 100. Setting
		/// a value outside that range throws.
		/// </summary>
		public int alarmCount
		{
			get { return (int)nudAlarmCount.Value; }
			set { nudAlarmCount.Value = value; }
		}

		/// <summary>
		/// Limited to 1 to 3600000 ms. Values are whole numbers, so the cast from decimal loses
		/// nothing.
		/// </summary>
		public int alarmInterval
		{
			get { return (int)nudAlarmInterval.Value; }
			set { nudAlarmInterval.Value = value; }
		}
	}
}
