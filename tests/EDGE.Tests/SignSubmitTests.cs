/*
 * Runs the host's Sign and Submit command from start to finish against a local Python submit
 * server and checks the zip, the signature inside it, what the server received and which messages
 * appeared. The server starts once for the fixture with a temporary store and one account, and
 * prints "ready" once it is listening. Each test first counts the lines already in received.log,
 * so Received returns only that test's uploads. Sign and Submit opens modal dialogs one after
 * another, so Run drives them from a WinForms timer: each tick takes the topmost visible modal
 * form and gives it the next queued step, starting with the preparation dialog.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Resources;
using System.Security.Cryptography;
using System.Windows.Forms;
using System.Xml.Linq;
using NUnit.Framework;
using SyreRa.Common;

namespace EDGE.Tests
{
	/// <summary>The host's sign-and-submit entry: FormatInfo prepares the EDD, SignSubmit saves or submits it to the local submit server stand-in.</summary>
	[TestFixture]
	public class SignSubmitTests : HostFixture
	{
		/// <summary>
		/// The same resource strings the code shows, so the expected messages match whatever text
		/// the resources hold.
		/// </summary>
		private static readonly ResourceManager Texts = new ResourceManager("Resources", typeof(SignSubmit).Assembly);
		private Process _server;
		private string _store;
		/// <summary>
		/// Number of lines in received.log when the test began.
		/// </summary>
		private int _seen;

		[OneTimeSetUp]
		public void StartServer()
		{
			string dir = TestContext.CurrentContext.TestDirectory;
			// Climbs parent directories until the server script is found; past the root
			// GetDirectoryName returns null and Path.Combine throws.
			while (!File.Exists(Path.Combine(dir, "stubs", "SubmitServer", "server.py")))
				dir = Path.GetDirectoryName(dir);
			// A fresh random folder under the temp path; StopServer deletes it recursively.
			_store = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
			_server = Process.Start(new ProcessStartInfo("python3", string.Format("\"{0}\" --store \"{1}\" --user alice:secret --timeout 300", Path.Combine(dir, "stubs", "SubmitServer", "server.py"), _store))
			{ UseShellExecute = false, RedirectStandardOutput = true });
			// Blocks until the server's first line, so no test sends anything before it is
			// listening.
			Assert.That(_server.StandardOutput.ReadLine(), Is.EqualTo("ready"));
		}

		[OneTimeTearDown]
		public void StopServer()
		{
			_server.Kill();
			_server.WaitForExit();
			Directory.Delete(_store, true);
		}

		[SetUp]
		public void Forget()
		{
			Messages.Clear();
			// Zero when the server has not logged anything yet.
			_seen = File.Exists(Path.Combine(_store, "received.log")) ? File.ReadAllLines(Path.Combine(_store, "received.log")).Length : 0;
		}

		/// <summary>Runs File > Sign and Submit; each step acts on the next modal dialog that opens (the preparation first: all tasks, OK), after the timer tick returns; a dialog still open after 30 s is closed.</summary>
		private void SignAndSubmit(params Action<Form>[] steps) => Run(Prepare("Tasks"), steps);

		private void Run(Action<Form> prepare, params Action<Form>[] steps)
		{
			// The preparation step always comes first, followed by the given steps in order.
			Queue<Action<Form>> queue = new Queue<Action<Form>>(new[] { prepare }.Concat(steps));
			Form last = null;
			Stopwatch watch = Stopwatch.StartNew();
			using (Timer timer = new Timer { Interval = 100 })
			{
				timer.Tick += (s, e) =>
				{
					// The last visible modal form in OpenForms is the one most recently shown, and
					// so the one on top.
					Form top = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible);
					// After 30 s every tick closes the open dialog, so an unhandled dialog cannot
					// block SignAndSubmit forever; any steps left over then fail the final
					// assertion.
					if (top != null && watch.Elapsed.TotalSeconds > 30)
						top.Close();
					// Skipping the form already handled gives each dialog exactly one step; the
					// next step waits until a different form is on top.
					if (top == null || top == last || queue.Count == 0)
						return;
					last = top;
					Action<Form> step = queue.Dequeue();
					// BeginInvoke runs the step after the tick returns, so a step that opens
					// another modal dialog, such as Save, does not nest inside the timer handler.
					top.BeginInvoke(new Action(() => step(top)));
				};
				timer.Start();
				// Returns only when every dialog has closed.
				Main.SignAndSubmit();
			}
			Assert.That(queue, Is.Empty);
		}

		/// <summary>Chooses what to submit in the preparation dialog (all items, or those whose text starts with one of the given) and clicks OK.</summary>
		private static Action<Form> Prepare(string choice, params string[] items) => prepare =>
		{
			// The radio button is picked by its text, such as "Tasks", "Locations" or "Chains of
			// custody".
			prepare.Controls.OfType<RadioButton>().Single(r => r.Text == choice).Checked = true;
			CheckedListBox list = prepare.Controls.OfType<CheckedListBox>().Single();
			for (int i = 0; i < list.Items.Count; i++)
				list.SetItemChecked(i, items.Length == 0 || items.Any(list.GetItemText(list.Items[i]).StartsWith));
			((Button)prepare.AcceptButton).PerformClick();
		};

		/// <summary>Fills the SignSubmit dialog as the user does and clicks the button.</summary>
		private static Action<Form> Fill(string user, string password, string facility, string url, string button, bool remember = false) => form =>
		{
			Find<CheckBox>(form, "chkSavePassword").Checked = remember;
			Find<TextBox>(form, "txtUser").Text = user;
			Find<TextBox>(form, "txtPassword").Text = password;
			Find<Control>(form, "cmbFacility").Text = facility;
			ComboBox urls = Find<ComboBox>(form, "cmbSubmitURL");
			// Selects the first URL that starts with the given prefix ("http" or "ftp"), or null
			// when none does.
			urls.SelectedItem = urls.Items.Cast<string>().FirstOrDefault(u => u.StartsWith(url));
			Find<Button>(form, button).PerformClick();
		};

		/// <summary>
		/// Accepts the file dialog with whatever file name it proposes.
		/// </summary>
		private static void ClickSave(Form fileDialog) => ((Button)fileDialog.AcceptButton).PerformClick();

		/// <summary>The entries of a zip file, extracted (the test project does not reference System.IO.Compression).</summary>
		private string Unzip(string zip)
		{
			string dir = Path.Combine(Dir, Path.GetRandomFileName());
			// Loads ZipFile by its assembly-qualified name; the true argument makes a missing type
			// throw instead of returning null.
			Type.GetType("System.IO.Compression.ZipFile, System.IO.Compression.FileSystem, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089", true)
				.GetMethod("ExtractToDirectory", new[] { typeof(string), typeof(string) }).Invoke(null, new object[] { zip, dir });
			return dir;
		}

		/// <summary>The lines the server logged during the test: "name md5 OK|BAD".</summary>
		private string[] Received() => File.Exists(Path.Combine(_store, "received.log")) ? File.ReadAllLines(Path.Combine(_store, "received.log")).Skip(_seen).ToArray() : new string[0];

		[Test]
		public void SignAndSave_WritesTheZipWithTheDataAndTheSignature()
		{
			// The saved zip is expected in Dir, which is where the next line searches.
			CurrentUser.GetCurrentUser().SetValue("LocalWorkingFolder", Dir);
			SignAndSubmit(Fill("alice", "secret", "FAC1", "http", "btnSave"), ClickSave);
			// The file name includes the facility code; Single requires exactly one such zip.
			string unzipped = Unzip(Directory.GetFiles(Dir, "*.FAC1.EDGE.zip").Single());
			byte[] data = File.ReadAllBytes(Path.Combine(unzipped, "EDGE.xml"));
			Assert.That(System.Text.Encoding.UTF8.GetString(data), Does.Contain("<sys_sample_code>S1</sys_sample_code>").And.Contain("<sys_sample_code>S2</sys_sample_code>"));
			XElement signature = XElement.Load(Path.Combine(unzipped, "signature.xml"));
			Assert.That((string)signature.Attribute("user"), Is.EqualTo("alice"));
			// Recomputes HMAC-SHA256 keyed with the text of the hash element, over the XML bytes
			// followed by the user name's UTF-8 bytes, and compares it in base64 with the value
			// element.
			using (HMACSHA256 hmac = new HMACSHA256(System.Text.Encoding.UTF8.GetBytes((string)signature.Element("hash"))))
				Assert.That((string)signature.Element("value"), Is.EqualTo(Convert.ToBase64String(hmac.ComputeHash(data.Concat(System.Text.Encoding.UTF8.GetBytes("alice")).ToArray()))));
			Assert.That(Messages, Is.EqualTo(new[] { Texts.GetString("EddSignedAndSaved") }));
		}

		/// <summary>
		/// The second case expects a password of one space to be refused as missing.
		/// </summary>
		[TestCase("", "secret", "UsernameReq", TestName = "SignAndSave_EmptyUserIsRefused")]
		[TestCase("alice", " ", "PasswordReq", TestName = "SignAndSave_EmptyPasswordIsRefused")]
		public void SignAndSave_MissingCredentials(string user, string password, string message)
		{
			CurrentUser.GetCurrentUser().SetValue("LocalWorkingFolder", Dir);
			SignAndSubmit(form =>
			{
				Fill(user, password, "FAC1", "http", "btnSave")(form);
				// The dialog is closed after the refusal so Run can return; no zip may exist.
				form.Close();
			});
			Assert.That(Messages, Is.EqualTo(new[] { Texts.GetString(message) }));
			Assert.That(Directory.GetFiles(Dir, "*.zip"), Is.Empty);
		}

		[Test]
		public void SubmitByWebService_TheServerReceivesTheWholeFileWithItsChecksum()
		{
			SignAndSubmit(Fill("alice", "secret", "FAC1", "http", "btnSubmit"));
			string[] received = Received();
			// Exactly one upload is expected, and it must be logged as OK.
			Assert.That(received, Has.Length.EqualTo(1).And.All.EndsWith(" OK"));
			// Cuts the checksum and status from the end of the log line, which leaves the stored
			// file name.
			string name = received[0].Substring(0, received[0].Length - 36);
			Assert.That(name, Does.EndWith(".FAC1.EDGE.zip"));
			// The server's stored copy is unzipped to check that the whole file arrived.
			Assert.That(File.ReadAllText(Path.Combine(Unzip(Path.Combine(_store, name)), "EDGE.xml")), Does.Contain("<sys_loc_code>MW-2</sys_loc_code>"));
			Assert.That(Messages, Is.EqualTo(new[] { string.Format(Texts.GetString("TransmitEddSuccess"), name) }));
		}

		[Test]
		public void SubmitByWebService_WrongPasswordIsRefused()
		{
			SignAndSubmit(Fill("alice", "wrong", "FAC1", "http", "btnSubmit"));
			Assert.That(Messages, Is.EqualTo(new[] { Texts.GetString("UserAndPassNotAccepted") }));
			// A refused login must not log any upload.
			Assert.That(Received(), Is.Empty);
		}

		[Test]
		public void SubmitByFtp_TheFileArrives()
		{
			SignAndSubmit(Fill("alice", "secret", "FAC1", "ftp", "btnSubmit"));
			string line = Received().Single();
			string name = line.Substring(0, line.Length - 36);
			Assert.That(name, Does.EndWith(".FAC1.EDGE.zip"));
			Assert.That((string)XElement.Load(Path.Combine(Unzip(Path.Combine(_store, name)), "signature.xml")).Attribute("user"), Is.EqualTo("alice"));
			Assert.That(Messages, Is.EqualTo(new[] { string.Format(Texts.GetString("TransmitEddSuccess"), name) }));
		}

		[Test]
		public void UserAndPasswordAreRememberedForTheSchema()
		{
			// The first run saves the credentials; the second only reads what the dialog shows and
			// then closes it.
			SignAndSubmit(Fill("alice", "secret", "FAC1", "http", "btnSubmit", true));
			string[] shown = null;
			SignAndSubmit(form =>
			{
				shown = new[] { Find<TextBox>(form, "txtUser").Text, Find<TextBox>(form, "txtPassword").Text, Find<CheckBox>(form, "chkSavePassword").Checked.ToString() };
				form.Close();
			});
			Assert.That(shown, Is.EqualTo(new[] { "alice", "secret", "True" }));
			// The saved password setting must exist and must not contain the password in plain
			// text.
			Assert.That(CurrentUser.GetCurrentUser().GetValue("EDGE_SignedEDDPassword", null), Is.Not.Null.And.Not.Contains("secret"));
		}

		/// <summary>Two chains of custody, COC-A with sample S1 and COC-B with S2; the EDD prepared for the one chosen.</summary>
		private System.Data.DataSet PrepareByChain(string chosen)
		{
			// Adds two chains of custody, each linked to one sample, so that choosing one chain
			// selects one sample.
			System.Data.DataTable cocs = Table("SampleCOCSPM_v1");
			foreach (string[] coc in new[] { new[] { "COC-A", "S1" }, new[] { "COC-B", "S2" } })
			{
				System.Data.DataRow row = cocs.NewRow();
				row["chain_of_custody"] = coc[0];
				row["sys_sample_code"] = coc[1];
				cocs.Rows.Add(row);
			}
			System.Data.DataSet prepared = null;
			Run(Prepare("Chains of custody", chosen), form =>
			{
				// The prepared data set is read from the dialog, which is then closed without
				// saving or submitting.
				prepared = ((SignSubmit)form).m_EFD;
				form.Close();
			});
			return prepared;
		}

		[Test]
		public void Prepare_ByChainOfCustody_KeepsItsSamplesAndTheCocTablesOnly()
		{
			System.Data.DataSet prepared = PrepareByChain("COC-A");
			Assert.That(prepared.Tables["FieldSample_v1"].Select().Select(r => r["sys_sample_code"]), Is.EqualTo(new[] { "S1" }));
			Assert.That(prepared.Tables["SampleCOCSPM_v1"].Select().Select(r => r["chain_of_custody"]), Is.EqualTo(new[] { "COC-A" }));
			// Tables unrelated to chains of custody, such as WaterLevel_v1, are expected to be
			// left out.
			Assert.That(prepared.Tables.Contains("WaterLevel_v1"), Is.False);
		}

		[Test]
		public void Prepare_ByChainOfCustody_DropsTheFirstRowsOfTheOtherChains()
		{
			System.Data.DataSet prepared = PrepareByChain("COC-B");
			// DataTable.Select() with no filter leaves out deleted rows, so Live lists only the
			// rows still present; the empty FieldResults string means none remain for COC-B's
			// sample.
			string Live(string table, string column) => string.Join(",", prepared.Tables[table].Select().Select(r => r[column]));
			Assert.That(new[] { Live("FieldSample_v1", "sys_sample_code"), Live("FieldResults_v1", "sys_sample_code"), Live("SampleCOCSPM_v1", "chain_of_custody") }, Is.EqualTo(new[] { "S2", "", "COC-B" }));
		}

		/// <summary>
		/// Each case gives the choice, the checked item, then the samples, locations and tasks
		/// expected to remain; choosing location MW-1, for example, keeps S1, MW-1 and both tasks.
		/// </summary>
		[TestCase("Locations", "MW-1", "S1", "MW-1", "T2,T1", TestName = "Prepare_ByLocation_KeepsTheChosenLocationsAndRowsWithoutLocation")]
		[TestCase("Tasks", "T2", "S2", "MW-1,MW-2", "T2", TestName = "Prepare_ByTask_DeletesTheOtherTasksDataAndKeepsRowsWithoutTask")]
		[TestCase("Locations", "MW-2", "S2", "MW-2", "T2,T1", TestName = "Prepare_ByLocation_DropsTheFirstRowsOfTheOtherLocations")]
		public void Prepare(string choice, string item, string samples, string locations, string tasks)
		{
			System.Data.DataSet prepared = null;
			Run(Prepare(choice, item), form =>
			{
				prepared = ((SignSubmit)form).m_EFD;
				form.Close();
			});
			string Live(string table, string column) => string.Join(",", prepared.Tables[table].Select().Select(r => r[column]));
			Assert.That(new[] { Live("FieldSample_v1", "sys_sample_code"), Live("Location_v1", "sys_loc_code"), Live("Task_v1", "task_code") }, Is.EqualTo(new[] { samples, locations, tasks }));
			// The host's own EDD still holds both samples, so preparation works on a separate data
			// set.
			Assert.That(Main.GetFormat().Edd.Tables["FieldSample_v1"].Select(), Has.Length.EqualTo(2));
		}
	}
}
