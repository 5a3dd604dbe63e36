/*
 * Wraps the IDE's automation objects so they can be read through reflection without a compile-time
 * reference to EnvDTE. Each wrapper pairs a late-bound COM object with an interface Type loaded by
 * full name from an automation assembly. Each getter reads one property, or calls Item, and
 * returns the result inside the next wrapper. The chain runs from SCDTE to the solution. From
 * there it goes either to the startup project list, or through Projects, a project's active
 * configuration and its Properties down to a single property value.
 */
using System;
using System.Reflection;

namespace SCEnvDTE
{
    public class AssemblyWrapper
    {
        /// <summary>
        /// The automation object being wrapped; every reflection call is made against it using
        /// m_Type.
        /// </summary>
        protected object m_pObject;
        /// <summary>
        /// Interface type found by name in the loaded assembly; if the name isn't there this is
        /// null and later reflection calls through it throw.
        /// </summary>
        protected Type m_Type;
        public AssemblyWrapper(object pObj, string AssemblyName, string TypeName)
        {
            m_pObject = pObj;
            // Assembly.Load throws if the assembly can't be resolved, so building any wrapper
            // fails when the automation assemblies aren't available.
            Assembly asmbly = Assembly.Load(AssemblyName);
            m_Type = asmbly.GetType(TypeName);
        }
        public object GetObject()
        {
            return m_pObject;
        }
        public void SetObject(object obj)
        {
            m_pObject = obj;
        }
        /// <summary>
        /// Hides object.GetType: callers get the wrapped interface type, not the wrapper's own
        /// class.
        /// </summary>
        public Type GetType()
        {
            return m_Type;
        }
        public void SetType(Type type)
        {
            m_Type = type;
        }
    }
	/// <summary>
	/// Summary description for SCProperty
	/// </summary>
	public class SCProperty : AssemblyWrapper
	{
        public SCProperty(object pObj)
            : base(pObj, "EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE.Property") 
        {
        }
        public object GetValue()
        {
            // The property is looked up on the interface type, since the runtime type of a COM
            // object does not expose it for reflection.
            PropertyInfo prop = m_Type.GetProperty("Value");
            return prop.GetValue(m_pObject, null);
        }
        public string GetName()
        {
            PropertyInfo prop = m_Type.GetProperty("Name");
            return (string)prop.GetValue(m_pObject, null);
        }

	}
	/// <summary>
	/// Summary description for SCProperties
	/// </summary>
	public class SCProperties : AssemblyWrapper
	{

        public SCProperties(object pObj)
            : base(pObj, "EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE.Properties") 
        {
        }

        public SCProperty Item(object pObj)
        {
            // Item is called with one argument, which at the call site is a property name such as
            // OutputPath.
            MethodInfo mthd = m_Type.GetMethod("Item");
            object[] parameters = new object[1];
            parameters[0] = pObj;
            return new SCProperty(mthd.Invoke(m_pObject, parameters));
        }

	}
	/// <summary>
	/// Summary description for SCConfiguration.
	/// </summary>
	public class SCConfiguration : AssemblyWrapper
	{
        public SCConfiguration(object pObj)
            : base(pObj, "EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE.Configuration") 
        {
        }
        public SCProperties GetProperties()
        {
            // Each call builds a fresh wrapper, which loads the assembly and looks up the type
            // again.
            PropertyInfo prop = m_Type.GetProperty("Properties");
            return new SCProperties(prop.GetValue(m_pObject, null));
        }

    }
	/// <summary>
	/// Summary description for SCConfigurationManager.
	/// </summary>
	public class SCConfigurationManager : AssemblyWrapper
    {
        public SCConfigurationManager(object pObj)
            : base(pObj, "EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE.ConfigurationManager") 
        {
        }
        public SCConfiguration GetActiveConfiguration()
        {
            // The configuration currently selected in the IDE, whose properties hold settings such
            // as the output path.
            PropertyInfo prop = m_Type.GetProperty("ActiveConfiguration");
            return new SCConfiguration(prop.GetValue(m_pObject, null));
        }

	}
	/// <summary>
	/// Summary description for SCProject.
	/// </summary>
	public class SCProject : AssemblyWrapper
	{

        public SCProject(object pObj)
            : base(pObj, "EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE.Project") 
        {
        }
        public SCConfigurationManager GetConfigurationManager()
        {
            PropertyInfo prop = m_Type.GetProperty("ConfigurationManager");
            return new SCConfigurationManager(prop.GetValue(m_pObject, null));
        }
        public string GetFullName()
        {
            // FullName is the path of the project file; the caller strips the file name from it to
            // get the project folder.
            PropertyInfo prop = m_Type.GetProperty("FullName");
            return (string)prop.GetValue(m_pObject, null);
        }

    }
	/// <summary>
	/// Summary description for SCProjects.
	/// </summary>
	public class SCProjects : AssemblyWrapper
	{

        public SCProjects(object pObj)
            : base(pObj, "EnvDTE, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE.Projects") 
        {
        }
        public SCProject Item(object pObj)
        {
            // The argument here is an entry taken from the startup project list, used as the key
            // into the solution's projects.
            MethodInfo mthd = m_Type.GetMethod("Item");
            object[] parameters = new object[1];
            parameters[0] = pObj;
            return new SCProject(mthd.Invoke(m_pObject, parameters));
        }

	}
	/// <summary>
	/// Summary description for SCSolutionBuild.
	/// </summary>
	public class SCSolutionBuild : AssemblyWrapper
	{
        /// <summary>
        /// This wrapper and the two below load EnvDTE80, because SolutionBuild2, Solution2 and DTE2
        /// are declared there rather than in EnvDTE.
        /// </summary>
        public SCSolutionBuild(object pObj)
            : base(pObj, "EnvDTE80, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE80.SolutionBuild2")
        {
        }
        public object[] GetStartupProjects()
        {
            PropertyInfo prop = m_Type.GetProperty("StartupProjects");
            // Arrives as an object array whose entries the caller reads as strings; an empty array
            // means no startup project is set.
            return (object[])prop.GetValue(m_pObject, null);
        }
    }
	/// <summary>
	/// Summary description for SCSolution.
	/// </summary>
	public class SCSolution : AssemblyWrapper
	{
        public SCSolution(object pObj)
            : base(pObj, "EnvDTE80, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE80.Solution2") 
        {
        }
        public SCSolutionBuild GetSolutionBuild()
        {
            PropertyInfo prop = m_Type.GetProperty("SolutionBuild");
            return new SCSolutionBuild(prop.GetValue(m_pObject, null));
        }
        public SCProjects GetProjects()
        {
            PropertyInfo prop = m_Type.GetProperty("Projects");
            return new SCProjects(prop.GetValue(m_pObject, null));
        }

	}
    public class SCDTE : AssemblyWrapper
    {
        public SCDTE(object pObj)
            : base(pObj, "EnvDTE80, Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", "EnvDTE80.DTE2")
        {
        }
        public SCSolution GetSolution()
        {
            PropertyInfo prop = m_Type.GetProperty("Solution");
            return new SCSolution(prop.GetValue(m_pObject, null));
        }
    }
}
