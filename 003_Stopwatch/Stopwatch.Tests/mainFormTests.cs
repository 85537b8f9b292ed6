/*
 * Tests the stopwatch form end to end by reaching its private fields, handlers and controls
 * through reflection, and also tests the settings file reader. xUnit builds a fresh instance for
 * each test, so the constructor opens a new form. Dispose closes that form, writes back the config
 * text read at construction and deletes the temporary log. Timing tests either sleep real time and
 * then run the tick handler, or plant the banked time and checkpoints with After so the clock
 * barely matters. Tests that need the modal alarm dialog go through AlarmDialog.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace Stopwatch.Tests
{
	// Drives mainForm through its own controls and handlers; a timer's Tick handler is called
	// instead of waiting for it. The StopWatch.config beside Stopwatch.exe in this output folder is
	// put back after each test.
	public class mainFormTests : IDisposable
	{
		static readonly string config = Path.Combine(Path.GetDirectoryName(typeof(mainForm).Assembly.Location), "StopWatch.config");
		/// <summary>
		/// Read once per test instance, before any test can overwrite the file, so Dispose can
		/// restore it exactly.
		/// </summary>
		readonly string shipped = File.ReadAllText(config);
		readonly string log = Path.GetTempFileName();
		mainForm watch;

		public mainFormTests()
		{
			// Set before the form is created; the alarm test reads this file and expects one
			// PlaySound line per alarm played.
			Environment.SetEnvironmentVariable("COREDLL_LOG", log);
			watch = Open();
		}

		public void Dispose()
		{
			watch.Dispose();
			// The config is restored only after the form is gone, so saves made by Exit or the
			// alarm dialog never leak into the next test.
			File.WriteAllText(config, shipped);
			File.Delete(log);
		}

		static mainForm Open()
		{
			mainForm form = new mainForm();
			form.Show();
			// Pumps the messages queued by Show so the form has loaded before a test touches its
			// controls.
			Application.DoEvents();
			return form;
		}

		T Get<T>(string name)
		{
			// An unknown name makes GetField return null and the call throw, and a wrong T throws
			// on the cast.
			return (T)typeof(mainForm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(watch);
		}

		void Set(string name, object value)
		{
			typeof(mainForm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).SetValue(watch, value);
		}

		void Call(string name)
		{
			// Handlers are invoked with the test as sender, so this only fits methods taking
			// (object, EventArgs).
			typeof(mainForm).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(watch, new object[] { this, EventArgs.Empty });
		}

		void Click(string button)
		{
			Get<Button>(button).PerformClick();
		}

		/// <summary>
		/// NumericUpDown throws if a value lies outside its Minimum and Maximum.
		/// </summary>
		void Preset(int hours, int minutes, int seconds)
		{
			Get<NumericUpDown>("nudHours").Value = hours;
			Get<NumericUpDown>("nudMinutes").Value = minutes;
			Get<NumericUpDown>("nudSeconds").Value = seconds;
		}

		// The display as hh:mm:ss from the digits last drawn, and the milliseconds label.
		string Display()
		{
			return string.Format("{0:00}:{1:00}:{2:00}.{3}", Get<int>("iHour"), Get<int>("iMinutes"), Get<int>("iSeconds"), Get<Label>("lblMillisec").Text);
		}

		// Shows the display as it is after this many milliseconds of running, and checks that the
		// milliseconds lie within the few that pass before the tick reads the clock.
		string After(double milliseconds, int shownMilliseconds, int sign)
		{
			Set("isReset", false);
			Set("CheckPoint", Environment.TickCount);
			Set("CheckPoint2", DateTime.Now.Ticks);
			Set("bankedTime", milliseconds);
			Call("stopwatchTimer_Tick");
			// Count up: 61500 banked shows 500 plus the few elapsed milliseconds. Count down
			// subtracts them, so sign -1 keeps off positive.
			int off = sign * (int.Parse(Get<Label>("lblMillisec").Text) - shownMilliseconds);
			Assert.InRange(off, 0, 99);
			return Display().Substring(0, 9);
		}

		string Setting(string element)
		{
			System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
			doc.Load(config);
			// A missing element makes the indexer yield null, so this call throws.
			return doc.GetElementsByTagName(element)[0].InnerText;
		}

		[Fact]
		public void CountUpShowsPresetPlusElapsedAndStartResumesAfterStop()
		{
			Preset(0, 1, 5);
			Click("btnStartStop");
			Thread.Sleep(600);
			Click("btnStartStop");
			Assert.Equal("Start", Get<Button>("btnStartStop").Text);
			// This pause falls while stopped and must not count. 65 s preset plus 0.6 + 0.6 s
			// running gives 00:01:06 and about 200 ms; the range allows for timer slack.
			Thread.Sleep(1000);
			Click("btnStartStop");
			Thread.Sleep(600);
			Call("stopwatchTimer_Tick");
			Assert.StartsWith("00:01:06.", Display());
			Assert.InRange(int.Parse(Get<Label>("lblMillisec").Text), 150, 900);
			Assert.EndsWith(Get<Label>("lblMillisec").Text, Get<string>("timeText"));
		}

		[Fact]
		public void ResetClearsTimeAndLapsAndShowsThePreset()
		{
			Preset(0, 0, 7);
			Click("btnStartStop");
			Call("stopwatchTimer_Tick");
			Click("btnLap");
			Click("btnStartStop");
			Click("btnReset");
			// Reset shows the preset again, not zero.
			Assert.Equal("00:00:07.000", Display());
			Assert.Empty(Get<ListBox>("lbLapTimes").Items);
			Assert.Equal(0.0, Get<double>("bankedTime"));
		}

		[Fact]
		public void CountDownStopsItselfAtZeroAndTheAlarmPlaysAsSet()
		{
			AlarmDialog(delegate(settingsForm dialog) {
				dialog.alarmCount = 3;
				dialog.alarmInterval = 2000;
				dialog.DialogResult = DialogResult.OK;
			});
			Preset(0, 0, 1);
			Get<CheckBox>("cbCountDown").Checked = true;
			Click("btnStartStop");
			Thread.Sleep(400);
			Call("stopwatchTimer_Tick");
			Assert.StartsWith("00:00:00.", Display());
			// One second preset, about 0.4 s run, leaves roughly 600 ms or a little less.
			Assert.InRange(int.Parse(Get<Label>("lblMillisec").Text), 100, 600);
			Thread.Sleep(700);
			Call("stopwatchTimer_Tick");
			Assert.Equal("00:00:00.000", Display());
			Assert.Equal("Start", Get<Button>("btnStartStop").Text);
			Assert.False(Get<System.Windows.Forms.Timer>("stopwatchTimer").Enabled);
			Assert.True(Get<System.Windows.Forms.Timer>("alarmTimer").Enabled);
			Assert.Equal(2000, Get<System.Windows.Forms.Timer>("alarmTimer").Interval);
			// Four ticks yield only three logged plays and leave the alarm timer off, so the count
			// set in the dialog caps the plays.
			for (int i = 0; i < 4; i++)
				Call("alarmTimer_Tick");
			Assert.False(Get<System.Windows.Forms.Timer>("alarmTimer").Enabled);
			Assert.Equal(Enumerable.Repeat(@"PlaySound \Windows\Alarm1.wav 0x20001", 3), File.ReadAllLines(log));
		}

		[Fact]
		public void DisplayAddsPresetAndElapsedWithCarryAndCountsDownTheRest()
		{
			Preset(0, 0, 59);
			// 59 s preset plus 61.5 s elapsed is 120.5 s, which carries into 00:02:00. Counting
			// down, 1 h minus 1.5 s is 3598.5 s, which shows as 00:59:58.
			Assert.Equal("00:02:00.", After(61500, 500, 1));
			Preset(1, 0, 0);
			Get<CheckBox>("cbCountDown").Checked = true;
			Assert.Equal("00:59:58.", After(1500, 500, -1));
		}

		[Fact]
		public void LapPutsTheTimeOnTopAndClearEmptiesTheList()
		{
			Click("btnStartStop");
			Call("stopwatchTimer_Tick");
			Click("btnLap");
			Thread.Sleep(20);
			Call("stopwatchTimer_Tick");
			Click("btnLap");
			ListBox laps = Get<ListBox>("lbLapTimes");
			Assert.Equal(2, laps.Items.Count);
			// The newest lap is at index 0 and equals the text drawn by the last tick.
			Assert.Equal(Get<string>("timeText"), laps.Items[0]);
			Get<MenuItem>("miClearLapTimes").PerformClick();
			Assert.Empty(laps.Items);
		}

		[Fact]
		public void GreenSkinLoadsItsImagesAndIsKeptForTheNextStart()
		{
			Click("btnStartStop");
			Call("stopwatchTimer_Tick");
			Click("btnLap");
			Click("btnStartStop");
			Get<MenuItem>("miStandardStyle").PerformClick();
			Assert.Equal("Stopwatch.Resources.Type0.", Get<string>("imgPath"));
			// Switching style empties the lap list.
			Assert.Empty(Get<ListBox>("lbLapTimes").Items);
			Get<MenuItem>("miExit").PerformClick();
			// Exit writes the chosen style to the config, and a freshly opened form reads it back.
			Assert.Equal("0", Setting("skinType"));
			watch.Dispose();
			watch = Open();
			Assert.True(Get<MenuItem>("miStandardStyle").Checked);
			Assert.False(Get<MenuItem>("miPlainStyle").Checked);
			Assert.Equal("Stopwatch.Resources.Type0.", Get<string>("imgPath"));
		}

		// Opens Set > Alarm; while the dialog is up, hand reads what it shows and then edits it.
		settingsForm[] AlarmDialog(Action<settingsForm> hand)
		{
			// ShowDialog blocks PerformClick below, but this timer belongs to the same thread and
			// keeps ticking inside the modal loop. So hand can act on the dialog, and setting
			// DialogResult ends the dialog.
			System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
			timer.Interval = 20;
			settingsForm[] seen = new settingsForm[1];
			timer.Tick += delegate {
				foreach (settingsForm dialog in Application.OpenForms.OfType<settingsForm>().ToArray()) {
					// Records the dialog it found, so a caller can prove the dialog really opened.
					seen[0] = dialog;
					hand(dialog);
				}
			};
			timer.Start();
			Get<MenuItem>("miAlarm").PerformClick();
			timer.Dispose();
			return seen;
		}

		[Fact]
		public void AlarmSettingsOkStoresAndSavesCancelLeavesThem()
		{
			AlarmDialog(delegate(settingsForm dialog) {
				Assert.Equal(@"\Windows\Alarm1.wav", dialog.alarmFile);
				Assert.True(dialog.alarmOn);
				Assert.Equal(5, dialog.alarmCount);
				Assert.Equal(1000, dialog.alarmInterval);
				dialog.alarmFile = "ring.wav";
				dialog.alarmOn = false;
				dialog.alarmCount = 3;
				dialog.alarmInterval = 2000;
				dialog.DialogResult = DialogResult.OK;
			});
			Assert.Equal(new[] { "ring.wav", "Off", "3", "2000" }, new[] { "alarmFile", "alarmMode", "alarmCount", "alarmInterval" }.Select(Setting));

			// The not-null check guards against a dialog that never appeared, which would let the
			// unchanged-file check pass trivially.
			Assert.NotNull(AlarmDialog(delegate(settingsForm dialog) {
				dialog.alarmFile = "other.wav";
				dialog.DialogResult = DialogResult.Cancel;
			})[0]);
			Assert.Equal("ring.wav", Setting("alarmFile"));
			AlarmDialog(delegate(settingsForm dialog) {
				Assert.Equal("ring.wav", dialog.alarmFile);
				// After Cancel the dialog still shows the values stored by the earlier OK.
				Assert.False(dialog.alarmOn);
				dialog.DialogResult = DialogResult.Cancel;
			});
		}

		[Fact]
		public void ActivationLaysTheFormOutForLandscapeAndPortrait()
		{
			// OnActivated is protected on Form, so reflection is needed to raise it with chosen
			// bounds.
			MethodInfo activate = typeof(Form).GetMethod("OnActivated", BindingFlags.NonPublic | BindingFlags.Instance);
			watch.Bounds = new System.Drawing.Rectangle(0, 0, 320, 240);
			activate.Invoke(watch, new object[] { EventArgs.Empty });
			Assert.Equal(40, Get<Panel>("paneLED").Left);
			Assert.Equal(145, Get<Button>("btnStartStop").Left);
			Assert.False(Get<ListBox>("lbLapTimes").Visible);
			watch.Bounds = new System.Drawing.Rectangle(0, 0, 240, 320);
			activate.Invoke(watch, new object[] { EventArgs.Empty });
			Assert.Equal(0, Get<Panel>("paneLED").Left);
			Assert.True(Get<ListBox>("lbLapTimes").Visible);
		}

		[Fact]
		public void ExitSavesTheSettingsAndEndsTheProgram()
		{
			// The form was loaded from the shipped file with skinType 1 before this write, so Exit
			// saves its own 1 over the planted 0.
			File.WriteAllText(config, shipped.Replace("<skinType>1<", "<skinType>0<"));
			Get<MenuItem>("miExit").PerformClick();
			Assert.Equal("1", Setting("skinType"));
			Assert.True(watch.IsDisposed || !watch.Visible);
		}

		[Fact]
		public void SettingsLoadAndSaveAndAMissingElementStopsBoth()
		{
			File.WriteAllText(config, shipped.Replace("<alarmCount>5</alarmCount>", ""));
			AppSettingsReader reader = new AppSettingsReader();
			reader.LoadSettings();
			// alarmInterval comes after the removed element and is also null, so loading stops at
			// the first missing element and logs one error.
			Assert.Equal(new[] { "1", @"\Windows\Alarm1.wav", "On", null, null }, new[] { reader.skinType, reader.alarmFile, reader.alarmMode, reader.alarmCount, reader.alarmInterval });
			Assert.Single(reader.Errors);
			reader.skinType = "0";
			reader.SaveSettings();
			Assert.Equal("1", Setting("skinType"));
			// Errors accumulate across calls rather than being cleared. The failed save adds a
			// second error and leaves the file's skinType at 1.
			Assert.Equal(2, reader.Errors.Count);

			File.WriteAllText(config, shipped);
			reader.LoadSettings();
			reader.alarmFile = "ring.wav";
			reader.SaveSettings();
			AppSettingsReader next = new AppSettingsReader();
			next.LoadSettings();
			Assert.Equal(new[] { "1", "ring.wav", "On", "5", "1000" }, new[] { next.skinType, next.alarmFile, next.alarmMode, next.alarmCount, next.alarmInterval });
			Assert.Empty(next.Errors);
		}
	}
}
