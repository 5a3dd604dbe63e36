using System;
using System.IO;
using System.Windows.Forms;
using NUnit.Framework;

namespace NorbeRel.Tests
{
	[TestFixture]
	public class RunTimeTests
	{
		[Test]
		public void BareSkinFileIsLoadedFromStartupFolderAndDecorationEndsOnExit()
		{
			string strFull = Application.StartupPath + "\\runtime.skf";
			File.WriteAllText(strFull, "theme");
			SkinCrafter crafter = new SkinCrafter();
			CSCSkin2.Reports.Clear();
			crafter.SkinFile = "runtime.skf";
			// "theme" is written as 5 UTF-8 bytes. The load is not applied because the engine
			// refuses every licence. The bare name must resolve against Application.StartupPath to
			// match strFull.
			Assert.That(CSCSkin2.Reports, Is.EqualTo(new[] { "licence refused: SKINCRAFTER", "decoration started", "loaded " + strFull + " (5 bytes)", "not applied: unlicensed" }));

			CSCSkin2.Reports.Clear();
			crafter.OnApplicationExit(null, EventArgs.Empty);
			Assert.That(CSCSkin2.Reports, Is.EqualTo(new[] { "decoration ended" }));
			File.Delete(strFull);
		}

		[Test]
		public void MissingOrNoSkinFileLoadsNothing()
		{
			SkinCrafter crafter = new SkinCrafter();
			CSCSkin2.Reports.Clear();
			crafter.SkinFile = "/nonexistent/missing.skf";
			Assert.That(CSCSkin2.Reports, Has.Member("not loaded /nonexistent/missing.skf"));

			CSCSkin2.Reports.Clear();
			crafter.SkinFile = null;
			// A null SkinFile still sets up the licence and decoration but loads nothing, so no
			// load or apply report follows.
			Assert.That(CSCSkin2.Reports, Is.EqualTo(new[] { "licence refused: SKINCRAFTER", "decoration started" }));
		}

		[Test]
		public void DisposeReleasesTheHandleButNotTheWindow()
		{
			using (Form form = new Form())
			{
				SCNativeWindow window = new SCNativeWindow();
				window.AssignHandle(form.Handle);
				window.Dispose();
				Assert.That(window.Handle, Is.EqualTo(IntPtr.Zero));
				// Dispose only detaches the handle, so the form's window must still exist.
				Assert.That(form.IsHandleCreated && !form.IsDisposed, Is.True);
			}
		}

		[Test]
		public void ExampleReportsEachCase()
		{
			StringWriter output = new StringWriter();
			TextWriter saved = Console.Out;
			Console.SetOut(output);
			try { Example.Program.Main(new string[0]); }
			finally { Console.SetOut(saved); }
			string strText = output.ToString();
			// "demo theme" is 10 bytes.
			StringAssert.Contains("demo.skf (10 bytes); not applied: unlicensed", strText);
			StringAssert.Contains("not loaded", strText);
			StringAssert.Contains("Design time, SkinFile = demo.skf", strText);
			// The design-time line is printed last and ends with File.Exists of the copy.
			StringAssert.EndsWith(": True", strText.Trim());
		}
	}

	[TestFixture]
	public class DesignTimeTests
	{
		/// <summary>
		/// Subclassing exposes the protected InitializeDialog so the dialog filter it sets can be
		/// read back.
		/// </summary>
		class FilterProbe : SkinFileNameEditor
		{
			public string Filter()
			{
				using (OpenFileDialog dialog = new OpenFileDialog())
				{
					InitializeDialog(dialog);
					return dialog.Filter;
				}
			}
		}

		[Test]
		public void SkinFileIsClearedKeptOrCopiedBesideTheOutput()
		{
			string strDir = Path.Combine(Path.GetTempPath(), "norberel-design-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(strDir);
			string strSource = Path.Combine(strDir, "chosen.skf");
			string strTarget = strDir + "\\bin\\Debug\\chosen.skf";
			File.WriteAllText(strSource, "new theme");
			IdeStandIn.Ide.Start(strDir + "\\App.csproj", "bin\\Debug\\");
			try
			{
				SkinCrafter crafter = new SkinCrafter();
				crafter.Site = new Example.DesignSite(crafter);

				crafter.SkinFile = "relative.skf";
				Assert.That(crafter.SkinFile, Is.EqualTo("relative.skf"));
				// A relative name is kept as given, and no output folder is created for it.
				Assert.That(Directory.Exists(strDir + "\\bin\\Debug\\"), Is.False);

				crafter.SkinFile = strSource;
				Assert.That(File.ReadAllText(strTarget), Is.EqualTo("new theme"));
				File.WriteAllText(strSource, "newer theme");
				crafter.SkinFile = strSource;
				// Setting the same source again overwrites the earlier copy, and SkinFile then
				// holds only the file name.
				Assert.That(File.ReadAllText(strTarget), Is.EqualTo("newer theme"));
				Assert.That(crafter.SkinFile, Is.EqualTo("chosen.skf"));

				crafter.SkinFile = "";
				// An empty string is stored as null.
				Assert.That(crafter.SkinFile, Is.Null);
			}
			finally
			{
				IdeStandIn.Ide.Stop();
			}
		}

		[Test]
		public void NoIdeInTheRunningObjectTableFindsNoAutomationObject()
		{
			// Nothing is registered at this point, so the lookup yields 0.
			Assert.That(new SkinCrafter().GetCurrentDTE(), Is.EqualTo(0));
		}

		[Test]
		public void EditorOffersOnlySkfFiles()
		{
			string[] parts = new FilterProbe().Filter().Split('|');
			Assert.That(parts[1], Is.EqualTo("*.skf"));
			// "*.skf" must be the first pattern, and no other pattern may begin with "*".
			Assert.That(parts, Has.None.Matches<string>(p => p.StartsWith("*") && p != "*.skf"));
		}
	}
}
