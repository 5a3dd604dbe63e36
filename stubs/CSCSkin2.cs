/*
 * Stand-in for CSCSkin2, the native skinning engine (a renderer) behind NorbeRel.SkinCrafter.
 * It draws nothing. Its licence check refuses every key, so ApplySkin never themes a window;
 * LoadSkinFromFile really reads the named file and fails on a missing one. Each call adds a line
 * to Reports, which is how a program or test sees what the engine did.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

public unsafe struct CSCSkin2
{
	public static readonly List<string> Reports = new List<string>();

	public int m_bLicensed;
	public int m_bDecoration;
	public int m_bLoaded;
	public int m_bApplied;
	public long m_nSkinBytes;

	public static CSCSkin2* Create()
	{
		CSCSkin2* pSkin = (CSCSkin2*)Marshal.AllocHGlobal(sizeof(CSCSkin2));
		*pSkin = new CSCSkin2();
		return pSkin;
	}

	public int InitLicenKeys(string strName, string strCompany, string strEmail, string strKey)
	{
		m_bLicensed = 0;
		Reports.Add("licence refused: " + strName);
		return 0;
	}

	public int InitDecoration(bool bInit)
	{
		m_bDecoration = bInit ? 1 : 0;
		Reports.Add(bInit ? "decoration started" : "decoration off");
		return m_bDecoration;
	}

	public int DeInitDecoration()
	{
		m_bDecoration = 0;
		m_bApplied = 0;
		Reports.Add("decoration ended");
		return 1;
	}

	public int LoadSkinFromFile(string strFileName)
	{
		try
		{
			m_nSkinBytes = File.ReadAllBytes(strFileName).LongLength;
			m_bLoaded = 1;
			Reports.Add("loaded " + strFileName + " (" + m_nSkinBytes + " bytes)");
		}
		catch (IOException)
		{
			m_bLoaded = 0;
			Reports.Add("not loaded " + strFileName);
		}
		return m_bLoaded;
	}

	public int ApplySkin()
	{
		m_bApplied = (m_bLicensed != 0 && m_bLoaded != 0) ? 1 : 0;
		Reports.Add(m_bApplied != 0 ? "applied" : (m_bLicensed == 0 ? "not applied: unlicensed" : "not applied: no skin"));
		return m_bApplied;
	}
}
