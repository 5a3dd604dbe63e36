/*
 * The engine half of SkinCrafter: the constructor sets the component up and creates the native
 * engine held in scSkin, and the members below hand InitSCComponent's and OnApplicationExit's
 * calls on to that engine.
 */
using System;

namespace NorbeRel
{
	public partial class SkinCrafter
	{
		public unsafe SkinCrafter()
		{
			InitComponent();
			scSkin = CSCSkin2.Create();
		}
		public unsafe int InitLicenKeys(string strName, string strCompany, string strEmail, string strKey)
		{
			return scSkin->InitLicenKeys(strName, strCompany, strEmail, strKey);
		}
		public unsafe int InitDecoration(bool bInit)
		{
			m_bInitialized = scSkin->InitDecoration(bInit) != 0;
			return m_bInitialized ? 1 : 0;
		}
		public unsafe int DeInitDecoration()
		{
			m_bInitialized = false;
			return scSkin->DeInitDecoration();
		}
		public unsafe int LoadSkinFromFile(string strFileName)
		{
			return scSkin->LoadSkinFromFile(strFileName);
		}
		public unsafe int ApplySkin()
		{
			return scSkin->ApplySkin();
		}
	}
}
