/*
 * Short example of the theming library: sets SkinFile at run time to an existing and to a missing
 * .skf file, then sites a SkinCrafter in design mode, as the form designer does, with the IDE
 * stand-in running, and sets SkinFile to a full path. Prints what the engine and the designer
 * reported.
 */
using System;
using System.ComponentModel;
using System.IO;

namespace NorbeRel.Example
{
	public class Program
	{
		public static int Main(string[] args)
		{
			string strDir = Path.Combine(Path.GetTempPath(), "norberel-example-" + System.Diagnostics.Process.GetCurrentProcess().Id);
			Directory.CreateDirectory(strDir);
			string strSkin = Path.Combine(strDir, "demo.skf");
			File.WriteAllText(strSkin, "demo theme");

			SkinCrafter crafter = new SkinCrafter();
			foreach (string strFile in new string[] { strSkin, Path.Combine(strDir, "missing.skf") })
			{
				CSCSkin2.Reports.Clear();
				crafter.SkinFile = strFile;
				Console.WriteLine("Run time, SkinFile = " + strFile + ": " + string.Join("; ", CSCSkin2.Reports));
			}

			IdeStandIn.Ide.Start(strDir + "\\Demo.csproj", "bin\\Debug\\");
			SkinCrafter designed = new SkinCrafter();
			designed.Site = new DesignSite(designed);
			designed.SkinFile = strSkin;
			IdeStandIn.Ide.Stop();
			string strCopy = strDir + "\\bin\\Debug\\" + designed.SkinFile;
			Console.WriteLine("Design time, SkinFile = " + designed.SkinFile + ", copied to " + strCopy + ": " + File.Exists(strCopy));
			return 0;
		}
	}

	/// <summary>The site a form designer gives a component: it puts the component in design mode.</summary>
	public class DesignSite : ISite
	{
		readonly IComponent m_Component;
		public DesignSite(IComponent component) { m_Component = component; }
		public IComponent Component { get { return m_Component; } }
		public IContainer Container { get { return null; } }
		public bool DesignMode { get { return true; } }
		public string Name { get; set; }
		public object GetService(Type serviceType) { return null; }
	}
}
