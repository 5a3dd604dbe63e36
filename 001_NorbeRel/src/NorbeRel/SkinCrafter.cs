/*
 * Provides a component that themes an application's windows at run time and, at design time,
 * prepares the theme file for that. At run time InitComponent resets the settings and hooks
 * application exit. Assigning SkinFile then stores the name and calls InitSCComponent, which
 * registers the licence, starts decoration, resolves a relative name against the startup folder,
 * and loads and applies the theme. At design time SkinFile copies a chosen file into the startup
 * project's output folder, found through the running object table and the SCEnvDTE wrappers, and
 * keeps only its bare name so the run-time lookup finds it beside the executable.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;
using System.Collections;
using System.Runtime.InteropServices.ComTypes;

namespace NorbeRel
{
	public class SkinFileNameEditor : System.Windows.Forms.Design.FileNameEditor
	{
		public SkinFileNameEditor()
		{
		}
         /// <summary>
        /// Метод вызывается при открытии окна диалога - доступен для переопределения
        /// </summary>
        protected override void InitializeDialog(System.Windows.Forms.OpenFileDialog openFile)
        {
			// The filter has one label and one pattern, so the dialog lists only .skf files.
			openFile.Filter = "SkinCrafter file (*.skf)|*.skf||";
			openFile.Title = "Open SkinCrafter file";
        }
	}	
	/// <summary>
	/// Component summary description.
	/// </summary>
	[ToolboxBitmap(typeof(SkinCrafter))]
	public partial class SkinCrafter : Component{

		/// <summary>
		/// Native pointer held by the partial class; starts as null.
		/// </summary>
		unsafe CSCSkin2 * scSkin = null;

		public string m_reg_name = null;
		public string m_company = null;
		public string m_email = null;
		public string m_licenkey = null;

		public string m_skinFile = null;
		/// <summary>
		/// Passed to InitDecoration; false until InitComponent sets it.
		/// </summary>
		public bool m_bInitDecoration = false;
		public bool m_bInitialized = false;

		public static int Init() 
		{
			return 0; 
		}
		public static int Terminate()
		{
			return 0;
		}
		public void OnApplicationExit(object sender,EventArgs e)
		{
			// Attached only outside the designer, so decoration is torn down when the running
			// application exits.
			DeInitDecoration();
		}

		public void InitComponent()
		{
			m_reg_name = null;
			m_company = null;
			m_email = null;
			m_licenkey = null;

			m_bInitDecoration = true;
			m_skinFile = null;
			if(!DesignMode) 
			{
				Application.ApplicationExit += new EventHandler(OnApplicationExit);
			}
		}
		public void InitSCComponent()
		{
			InitLicenKeys("SKINCRAFTER","VENDOR.EXAMPLE", "support@vendor.example", "<LICENCE_KEY>");
			// Decoration starts before any theme is loaded; with no SkinFile set, nothing further
			// happens.
			InitDecoration(m_bInitDecoration);

			string strFullFileName = null;
			if (m_skinFile != null) 
			{
				strFullFileName = m_skinFile;
				// A bare name such as theme.skf becomes StartupPath\theme.skf, which is where the
				// design-time setter copies the file.
				if(!System.IO.Path.IsPathRooted(strFullFileName))
				{
					strFullFileName = System.Windows.Forms.Application.StartupPath + "\\" + m_skinFile;
				}

				LoadSkinFromFile(strFullFileName);
				ApplySkin();
			}
		}
		public int ChengeSkinForComponent(string strSkinFile)
		{
			ApplySkin();
			return 0;
		}
		public object GetCurrentDTE()
		{
			IMoniker [] monikers = null;
			string strVSAppName = "VisualStudio.DTE.8.0";
			
			string strCurrProcIDName = null;
			string strBufferName = null;

	        IEnumMoniker enumMoniker = null;
        
	        IRunningObjectTable rot = null;
			// rot is filled through the ref argument; if it stays null, the method returns the
			// boxed value 0 instead of an automation object.
			ATL.Module1.GetRunningObjectTable2(0,ref rot);
			
			if (rot != null)
			{
				rot.EnumRunning(out enumMoniker);
				if(enumMoniker != null)
				{
					IBindCtx bindCtx = null;
					// At most 100 running-object entries are fetched in one call and scanned.
					monikers = new IMoniker[100];
					IntPtr fetched = new IntPtr();
					enumMoniker.Next(100, monikers, fetched);
					
					ATL.Module1.CreateBindCtx2(0,ref bindCtx);
			        
					System.Diagnostics.Process pr = System.Diagnostics.Process.GetCurrentProcess();
					// The wanted entry's display name contains the DTE identifier and ends with this
					// process id, e.g. ":4242" for process 4242, which selects the IDE instance
					// hosting this designer.
					strCurrProcIDName = ":" + pr.Id.ToString();
					int i = 0;
					do
					{
						// Slots past the fetched entries stay null: none of the entries matched.
						if(monikers[i] == null)
						{
							i = 100;
							break;
						}
						monikers[i].GetDisplayName(bindCtx,null,out strBufferName);
						if(strBufferName != null)
						{
							if(strBufferName.IndexOf(strVSAppName) != -1)
							{
								if(strBufferName.EndsWith(strCurrProcIDName))
								{
									break;
								}
							}
						}

						i++;
					}while ( i < 100);
			
			        
					// i reaches 100 only when no entry matched.
					if(i < 100)
					{
						object tmp;
						rot.GetObject(monikers[i],out tmp);
						return tmp;
					}
				}
			}
			return 0;

		}
		/// <summary>
		/// Sets new SkinCrafter file and tries to load it
		/// </summary>
		[Browsable(true),
		Category("SkinCrafter"),
		Description("Select *.skf file"),
		DefaultValue(""),
		Editor(typeof(NorbeRel.SkinFileNameEditor), typeof(System.Drawing.Design.UITypeEditor)) ]
		public string SkinFile
		{
			get { return m_skinFile; }
			set 
			{ 	
				string strPathOut = null;

				if(DesignMode)
				{
					// An empty selection clears the setting; a relative name is stored as typed
					// and nothing is copied.
					if(value.CompareTo("") == 0)
					{
						m_skinFile = null;
						return;
					}
					if(!System.IO.Path.IsPathRooted(value))
					{
						m_skinFile = value;
						return;
					}
					if(Assembly.Load("EnvDTE80, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a") != null)
					{
						object pDTE = GetCurrentDTE();
						SCEnvDTE.SCDTE scDTE = new SCEnvDTE.SCDTE(pDTE);
						if(scDTE != null)
						{
							// Only the first startup project is used; its entry is the key for
							// finding the project in the solution.
							object [] arSolutionBuild = scDTE.GetSolution().GetSolutionBuild().GetStartupProjects();
							if(arSolutionBuild.Length > 0)
							{

								string strStartupProject = (string)arSolutionBuild.GetValue(0);
								SCEnvDTE.SCProject scProject = scDTE.GetSolution().GetProjects().Item(strStartupProject);
								SCEnvDTE.SCConfiguration scConfig = scProject.GetConfigurationManager().GetActiveConfiguration();
								if(scConfig != null)
								{
									SCEnvDTE.SCProperty scProperty = scConfig.GetProperties().Item("OutputPath");
									if(scProperty != null)
									{
										// OutputPath comes from the active configuration, so the
										// copy lands where the current build puts the executable.
										strPathOut = (string)scProperty.GetValue(); 
									}
									string strFileName = System.IO.Path.GetFileName(value);
									if(strPathOut != string.Empty && strFileName != string.Empty)
									{
										// A relative output path is joined to the project folder:
										// for C:\src\App\App.csproj and bin\Debug\ the result is
										// C:\src\App\bin\Debug\, and a leading backslash is not
										// doubled.
										if(!System.IO.Path.IsPathRooted(strPathOut))
										{
											string strProjFullName = scProject.GetFullName();
											int nLastIndexOf = strProjFullName.LastIndexOf('\\');
											if(nLastIndexOf > 0)
											{
												strProjFullName = strProjFullName.Remove(nLastIndexOf);
												if(strPathOut[0] == '\\')
												{
													strPathOut = strProjFullName  + strPathOut;
												}
												else
												{
													strPathOut= strProjFullName  + "\\" + strPathOut;
												}

											}
										}
										if(!System.IO.Directory.Exists(strPathOut))
										{
											System.IO.Directory.CreateDirectory(strPathOut);
										}
										
										// The target is a plain concatenation, so the output path
										// must end with a separator; an existing file is
										// overwritten, and only the bare name is kept for run
										// time.
										System.IO.File.Copy(value, strPathOut + strFileName, true); 
										m_skinFile = strFileName;

									}
								}

							}

						}

					}
				}
				else
				{
					// At run time every assignment reruns the whole setup, including licence and
					// decoration, and loads and applies the theme when the value isn't null.
					m_skinFile = value; 
					InitSCComponent();
				}
			}
		}

		/// <summary>
		/// Static, so one table is shared by all instances; readonly fixes the reference, but
		/// entries can still change.
		/// </summary>
		public static readonly Hashtable SCWndToSCNWMap = new Hashtable();

	}

}
