/*
 * Stand-in for the Windows running object table (a COM service) behind ATL.Module1: a small table
 * inside this process. Objects are registered under a moniker that is only a display name; the
 * table enumerates those monikers, gives their names and returns the registered objects.
 */
using System;
using System.Collections.Generic;
using Marshal = System.Runtime.InteropServices.Marshal;
using System.Runtime.InteropServices.ComTypes;

namespace ATL
{
	public static class Module1
	{
		static readonly RunningObjectTable s_Table = new RunningObjectTable();

		public static int GetRunningObjectTable2(int reserved, ref IRunningObjectTable prot)
		{
			prot = s_Table;
			return 0;
		}

		public static int CreateBindCtx2(int reserved, ref IBindCtx ppbc)
		{
			ppbc = new BindCtx();
			return 0;
		}
	}

	/// <summary>A moniker that carries only its display name.</summary>
	public class NameMoniker : IMoniker
	{
		readonly string m_strName;
		public NameMoniker(string strName) { m_strName = strName; }
		public void GetDisplayName(IBindCtx pbc, IMoniker pmkToLeft, out string ppszDisplayName) { ppszDisplayName = m_strName; }
		public int IsEqual(IMoniker pmkOtherMoniker)
		{
			string strOther;
			pmkOtherMoniker.GetDisplayName(null, null, out strOther);
			return strOther == m_strName ? 0 : 1;
		}
		public void GetClassID(out Guid pClassID) { pClassID = Guid.Empty; }
		public int IsDirty() { return 1; }
		public void Load(IStream pStm) { throw new NotSupportedException(); }
		public void Save(IStream pStm, bool fClearDirty) { throw new NotSupportedException(); }
		public void GetSizeMax(out long pcbSize) { pcbSize = 0; }
		public void BindToObject(IBindCtx pbc, IMoniker pmkToLeft, ref Guid riidResult, out object ppvResult) { throw new NotSupportedException(); }
		public void BindToStorage(IBindCtx pbc, IMoniker pmkToLeft, ref Guid riid, out object ppvObj) { throw new NotSupportedException(); }
		public void Reduce(IBindCtx pbc, int dwReduceHowFar, ref IMoniker ppmkToLeft, out IMoniker ppmkReduced) { ppmkReduced = this; }
		public void ComposeWith(IMoniker pmkRight, bool fOnlyIfNotGeneric, out IMoniker ppmkComposite) { throw new NotSupportedException(); }
		public void Enum(bool fForward, out IEnumMoniker ppenumMoniker) { ppenumMoniker = null; }
		public void Hash(out int pdwHash) { pdwHash = m_strName.GetHashCode(); }
		public int IsRunning(IBindCtx pbc, IMoniker pmkToLeft, IMoniker pmkNewlyRunning) { return 0; }
		public void GetTimeOfLastChange(IBindCtx pbc, IMoniker pmkToLeft, out FILETIME pFileTime) { pFileTime = new FILETIME(); }
		public void Inverse(out IMoniker ppmk) { throw new NotSupportedException(); }
		public void CommonPrefixWith(IMoniker pmkOther, out IMoniker ppmkPrefix) { throw new NotSupportedException(); }
		public void RelativePathTo(IMoniker pmkOther, out IMoniker ppmkRelPath) { throw new NotSupportedException(); }
		public void ParseDisplayName(IBindCtx pbc, IMoniker pmkToLeft, string pszDisplayName, out int pchEaten, out IMoniker ppmkOut) { throw new NotSupportedException(); }
		public int IsSystemMoniker(out int pdwMksys) { pdwMksys = 0; return 1; }
	}

	class RunningObjectTable : IRunningObjectTable
	{
		readonly Dictionary<int, KeyValuePair<IMoniker, object>> m_Entries = new Dictionary<int, KeyValuePair<IMoniker, object>>();
		int m_nNextCookie = 1;

		public int Register(int grfFlags, object punkObject, IMoniker pmkObjectName)
		{
			lock (m_Entries)
			{
				m_Entries[m_nNextCookie] = new KeyValuePair<IMoniker, object>(pmkObjectName, punkObject);
				return m_nNextCookie++;
			}
		}
		public void Revoke(int dwRegister)
		{
			// Revoking a cookie that is not registered does nothing here. The Windows table
			// instead reports an invalid-argument error, which .NET raises as an exception.
			lock (m_Entries) { m_Entries.Remove(dwRegister); }
		}
		public int IsRunning(IMoniker pmkObjectName)
		{
			return Find(pmkObjectName) != null ? 0 : 1;
		}
		public int GetObject(IMoniker pmkObjectName, out object ppunkObject)
		{
			ppunkObject = Find(pmkObjectName);
			// MK_E_UNAVAILABLE when nothing is registered under that name.
			return ppunkObject != null ? 0 : unchecked((int)0x800401E3);
		}
		/// <summary>
		/// NoteChangeTime keeps nothing in this stub, so GetTimeOfLastChange gives a zero time and
		/// success for any moniker, registered or not. The Windows table records the time it is
		/// given and reports it for the registered object.
		/// </summary>
		public void NoteChangeTime(int dwRegister, ref FILETIME pfiletime) { }
		public int GetTimeOfLastChange(IMoniker pmkObjectName, out FILETIME pfiletime) { pfiletime = new FILETIME(); return 0; }
		public void EnumRunning(out IEnumMoniker ppenumMoniker)
		{
			lock (m_Entries)
			{
				List<IMoniker> monikers = new List<IMoniker>();
				foreach (KeyValuePair<IMoniker, object> entry in m_Entries.Values) monikers.Add(entry.Key);
				ppenumMoniker = new MonikerEnumerator(monikers.ToArray());
			}
		}
		object Find(IMoniker pmk)
		{
			lock (m_Entries)
			{
				foreach (KeyValuePair<IMoniker, object> entry in m_Entries.Values)
					if (pmk == entry.Key || entry.Key.IsEqual(pmk) == 0) return entry.Value;
			}
			return null;
		}
	}

	class MonikerEnumerator : IEnumMoniker
	{
		readonly IMoniker[] m_Monikers;
		int m_nPos;
		public MonikerEnumerator(IMoniker[] monikers) { m_Monikers = monikers; }
		public int Next(int celt, IMoniker[] rgelt, IntPtr pceltFetched)
		{
			int n = 0;
			while (n < celt && m_nPos < m_Monikers.Length) rgelt[n++] = m_Monikers[m_nPos++];
			if (pceltFetched != IntPtr.Zero) Marshal.WriteInt32(pceltFetched, n);
			return n == celt ? 0 : 1;
		}
		public int Skip(int celt) { m_nPos += celt; return m_nPos <= m_Monikers.Length ? 0 : 1; }
		public void Reset() { m_nPos = 0; }
		public void Clone(out IEnumMoniker ppenum) { ppenum = new MonikerEnumerator(m_Monikers) { m_nPos = m_nPos }; }
	}

	class BindCtx : IBindCtx
	{
		readonly Dictionary<string, object> m_Params = new Dictionary<string, object>();
		BIND_OPTS m_Opts;
		public void RegisterObjectBound(object punk) { }
		public void RevokeObjectBound(object punk) { }
		public void ReleaseBoundObjects() { }
		public void SetBindOptions(ref BIND_OPTS pbindopts) { m_Opts = pbindopts; }
		public void GetBindOptions(ref BIND_OPTS pbindopts) { pbindopts = m_Opts; }
		public void GetRunningObjectTable(out IRunningObjectTable pprot) { pprot = null; Module1.GetRunningObjectTable2(0, ref pprot); }
		public void RegisterObjectParam(string pszKey, object punk) { m_Params[pszKey] = punk; }
		public void GetObjectParam(string pszKey, out object ppunk) { m_Params.TryGetValue(pszKey, out ppunk); }
		public void EnumObjectParam(out IEnumString ppenum) { ppenum = null; }
		public int RevokeObjectParam(string pszKey) { return m_Params.Remove(pszKey) ? 0 : 1; }
	}
}
