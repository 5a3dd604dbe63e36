/*
 * Stand-in for the IDE (Visual Studio, a host program) that hosts the form designer. Start()
 * registers, in this process's running object table (ATL.Module1), an automation object under a
 * display name holding "VisualStudio.DTE.8.0" and ":" plus the process id. Its solution has one
 * startup project with a FullName and an active configuration whose "OutputPath" property is
 * given. The objects are transparent proxies of the served EnvDTE interface types, and the by-name
 * loads of EnvDTE and EnvDTE80 version 8.0.0.0 are answered with the served assembly.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;

namespace IdeStandIn
{
	public static class Ide
	{
		static int s_nCookie;

		public static void Start(string strProjectFullName, string strOutputPath)
		{
			AppDomain.CurrentDomain.AssemblyResolve -= ResolveEnvDTE;
			AppDomain.CurrentDomain.AssemblyResolve += ResolveEnvDTE;

			string strUniqueName = System.IO.Path.GetFileName(strProjectFullName);
			object property = Automation.Make(typeof(EnvDTE.Property), "Value", strOutputPath, "Name", "OutputPath");
			object properties = Automation.Make(typeof(EnvDTE.Properties), "Item", (Func<object, object>)(key => (string)key == "OutputPath" ? property : null));
			object config = Automation.Make(typeof(EnvDTE.Configuration), "Properties", properties);
			object configManager = Automation.Make(typeof(EnvDTE.ConfigurationManager), "ActiveConfiguration", config);
			object project = Automation.Make(typeof(EnvDTE.Project), "FullName", strProjectFullName, "ConfigurationManager", configManager);
			object projects = Automation.Make(typeof(EnvDTE.Projects), "Item", (Func<object, object>)(key => (string)key == strUniqueName ? project : null));
			object build = Automation.Make(typeof(EnvDTE80.SolutionBuild2), "StartupProjects", new object[] { strUniqueName });
			object solution = Automation.Make(typeof(EnvDTE80.Solution2), "SolutionBuild", build, "Projects", projects);
			object dte = Automation.Make(typeof(EnvDTE80.DTE2), "Solution", solution);

			IRunningObjectTable rot = null;
			ATL.Module1.GetRunningObjectTable2(0, ref rot);
			Stop();
			s_nCookie = rot.Register(0, dte, new ATL.NameMoniker("!VisualStudio.DTE.8.0:" + System.Diagnostics.Process.GetCurrentProcess().Id));
		}

		public static void Stop()
		{
			IRunningObjectTable rot = null;
			ATL.Module1.GetRunningObjectTable2(0, ref rot);
			if (s_nCookie != 0) rot.Revoke(s_nCookie);
			s_nCookie = 0;
		}

		static Assembly ResolveEnvDTE(object sender, ResolveEventArgs args)
		{
			string strName = new AssemblyName(args.Name).Name;
			return (strName == "EnvDTE" || strName == "EnvDTE80") ? typeof(EnvDTE80.DTE2).Assembly : null;
		}
	}

	/// <summary>
	/// One automation object: each property getter or Item call is answered from a table of
	/// member names; a Func value is called with the first argument.
	/// </summary>
	class Automation : RealProxy, IRemotingTypeInfo
	{
		readonly Dictionary<string, object> m_Members = new Dictionary<string, object>();

		Automation(Type type) : base(type) { }

		public static object Make(Type type, params object[] members)
		{
			Automation proxy = new Automation(type);
			for (int i = 0; i < members.Length; i += 2) proxy.m_Members[(string)members[i]] = members[i + 1];
			return proxy.GetTransparentProxy();
		}

		public string TypeName { get { return GetProxiedType().FullName; } set { } }

		public bool CanCastTo(Type fromType, object o)
		{
			return fromType.IsInterface;
		}

		public override IMessage Invoke(IMessage msg)
		{
			IMethodCallMessage call = (IMethodCallMessage)msg;
			string strName = call.MethodName.StartsWith("get_") ? call.MethodName.Substring(4) : call.MethodName;
			object value;
			if (!m_Members.TryGetValue(strName, out value))
				return new ReturnMessage(new NotImplementedException(call.MethodName), call);
			Func<object, object> item = value as Func<object, object>;
			if (item != null) value = item(call.ArgCount > 0 ? call.GetArg(0) : null);
			return new ReturnMessage(value, null, 0, call.LogicalCallContext, call);
		}
	}
}
