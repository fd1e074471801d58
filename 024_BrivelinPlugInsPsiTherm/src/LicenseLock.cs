/*
 * Checks a licence through SevLockApi and reads user data from it. IsLicensed runs Init with three
 * decrypted arguments, then StartUp with the caller's key, and judges the licence from the StartUp
 * code. Each static getter reads one user-data field. On any exception a getter logs the stack
 * trace and returns a fallback (empty string, -1 or 0) instead of throwing.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.Resources;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;

using Brivelin.CyCore;
using Brivelin.CyCore.Licensing;
using Brivelin.PlugIns.PsiTherm.Resources;
using Brivelin.PrilaZo.IO;

namespace Brivelin.PlugIns.PsiTherm
{
	internal sealed class LicenseLock
	{
		public LicenseLock()
		{
		}
		
		internal static bool IsLicensed(string key,int daysActive)
		{

			try
			{
				int SevLockRet = SevLockApi.Init(
					CryptoHelper.DecryptString(A.TF.L(11933)),
					CryptoHelper.DecryptString(A.TF.L(11998)),
					CryptoHelper.DecryptString(A.TF.L(12047))
					);
				int error = SevLockApi.StartUp(key);
				if(error == 7)
				{
					int ret = SevLockApi.SetExpired(1);//the dog will expired now!!
				}
				// If the days used exceed daysActive, the lock is marked expired. For example,
				// daysActive 30 with DaysUsed 31 gives -1. Marking it expired does not change this
				// call's result, which rests only on StartUp.
				if(daysActive-SevLockApi.DaysUsed()<0)
				{
					SevLockApi.SetExpired(1);//the dog will expired now!!
				}

				// Only a StartUp result of 0 counts as licensed. Code 7 and every other code
				// return false.
				return (error == 0);
			}
			catch(Exception exp)
			{
				Logging.Log(null,exp.StackTrace,LoggingType.Error);
				return false;
			}
		}
		public static string CompanyName
		{
			get
			{
				try
				{
					return SevLockApi.GetUserData(SevLockApi.UserData.Company);
				}
				catch(Exception exp)
				{
					Logging.Log(null,exp.StackTrace,LoggingType.Error);
					return string.Empty;
				}
			}
		}
		public static string CompanyCity
		{
			get
			{
				try
				{
					return SevLockApi.GetUserData(SevLockApi.UserData.City);
				}
				catch(Exception exp)
				{
					Logging.Log(null,exp.StackTrace,LoggingType.Error);
					return string.Empty;
				}
			}
		}
		public static int LicenseNumber
		{
			get
			{
				try
				{

					string actDog = SevLockApi.GetUserData(SevLockApi.UserData.Company);
					if((actDog!=null)&&(actDog!=string.Empty))
					{
						// Keeps the text from the last occurrence of a marker to the end, strips a
						// second string from it and parses the rest as an integer. Empty company
						// data or a missing marker gives -1, and so does text that does not parse,
						// via the catch.
						int pos = actDog.LastIndexOf(A.TF.L(12136));
						if(pos>=0)
						{
							int licenceNumber = Convert.ToInt32(actDog.Remove(0,pos).Replace(A.TF.L(12139),""));
							return licenceNumber;
						}
					}
					return -1;
				}
				catch(Exception exp)
				{
					Logging.Log(null,exp.StackTrace,LoggingType.Error);
					return -1;
				}
			}
		}
		public static long ExpireDays
		{
			get
			{
				try
				{
					// Parses the DaysUsed text. Empty or non-numeric text makes Convert.ToInt32
					// throw, and the getter then returns 0.
					return Convert.ToInt32(DaysUsed);
				}
				catch(Exception exp)
				{
					Logging.Log(null,exp.StackTrace,LoggingType.Error);
					return 0;
				}
			}
		}
		public static string DaysUsed
		{
			get
			{
				try
				{
					return SevLockApi.GetUserData(SevLockApi.UserData.DaysDispatched);
				}
				catch(Exception exp)
				{
			        Logging.Log(null,exp.StackTrace,LoggingType.Error);
					return string.Empty;
				}
			}
		}
		public static string DaysNetUsed
		{
			get
			{
				try
				{
					return SevLockApi.GetUserData(SevLockApi.UserData.Weeks);

				}
				catch(Exception exp)
				{
			        Logging.Log(null,exp.StackTrace,LoggingType.Error);
					return string.Empty;
				}
			}
		}
	}
}
