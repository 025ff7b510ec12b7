/*
 * Decides whether the numerical library may be used, by giving ComponentModel licensing either a
 * full license or a trial license. GetLicense tries GetFullLicense first and falls back to
 * GetTrialLicense. Both read user, company and keys from the registry through GetSetting. At
 * design time they store a key in the license context, so compiled applications carry it to run
 * time. Full keys are GUIDs: CheckFullLicense checks them through modular exponentiation in
 * ComputeKeySignature and MultiplyModulus, a name hash and an expiry tied to the build number.
 * Trial keys go through CheckTrialKey, whose status code the trial path maps to a license, null or
 * an exception.
 */
using System;
using System.ComponentModel;
using System.Security;
using System.Security.Permissions;
using System.Reflection;
using System.Diagnostics;
using Microsoft.Win32;
using Extreme.Mathematics;

namespace Extreme
{
	public class LicenseProvider: System.ComponentModel.LicenseProvider
	{
		/// <summary>
		/// Length of the trial window in days, counted from the issue time encoded in a trial key.
		/// </summary>
		private const int TrialDays = 60;
		const string DesignAndCompile = "DesignAndCompile";
		const string GroupDescription = "Numerical Libraries for .NET";
		const string ProductDescription = "Quantex Numerical Libraries for .NET";

		const int UseProductSubKey = 1;
		/// <summary>
		/// Equals ModulusHigh * 2^32 + ModulusLow, so MultiplyModulus can reduce with the two
		/// 32-bit halves separately and finish with this full 64-bit value.
		/// </summary>
		const ulong Modulus64 = 4099621242564398137UL;

		public LicenseProvider()
		{
		}

		#region Key verification

		#region Constants

		static readonly byte[] PubKey = { (byte)'E', (byte)'O', (byte)'M', (byte)'0' };
		static readonly uint LargePrime = 3252043909;
		static readonly uint ModulusLow = 2763148345;
		static readonly uint ModulusHigh = 954517452;

		#endregion

		#region Registry settings access

		/// <summary>
		/// Looks up a named value first under the native Software key and then under the
		/// Wow6432Node view, returning the first non-null string. Any exception, including a cast
		/// failure when the value is not a string, counts as not found. A missing value comes back
		/// as an empty string rather than null.
		/// </summary>
		internal static string GetSetting(string Key)
		{
			string RV = null;
			try
			{
				RegistryKey regKey = Registry.LocalMachine.OpenSubKey("Software");
				if (regKey != null)
					regKey = regKey.OpenSubKey("CyvaRex");
				if (regKey != null)
				{
					// UseProductSubKey is the constant 1, so the product subkey is always opened
					// here.
					if (UseProductSubKey != 0)
						regKey = regKey.OpenSubKey("Numerical Libraries for .NET");
				}
				if (regKey != null)
					RV = (string)regKey.GetValue(Key);
			}
			catch (Exception) {
			}
			// The 32-bit registry view is tried only when the native path gives nothing.
			if (RV != null)
				return RV;
			try
			{
				RegistryKey regKey = Registry.LocalMachine.OpenSubKey("Software");
				if (regKey != null)
					regKey = regKey.OpenSubKey("Wow6432Node");
				if (regKey != null)
					regKey = regKey.OpenSubKey("CyvaRex");
				if (regKey != null)
					regKey = regKey.OpenSubKey("Numerical Libraries for .NET");
				if (regKey != null)
					RV = (string)regKey.GetValue(Key);
			}
			catch (Exception)
			{
			}
			return RV ?? string.Empty;
		}

		#endregion

		/// <summary>
		/// Throws a LicenseException pointing at the licenses file when isMissing is set; otherwise
		/// it returns without doing anything.
		/// </summary>
		private static void VerifyLicense(Type type, object instance, bool isMissing)
		{
			if (isMissing)
			{
				string Msg = "License missing. Please make sure that the component is listed correctly in the Licenses.licx file " + "and rebuild the application.";
				throw new LicenseException(type, instance, Msg);
			}
		}
		#region Crypto Utilities

		/// <summary>
		/// Widens to 64 bits before multiplying, so the product of two 32-bit values cannot
		/// overflow before reduction modulo LargePrime.
		/// </summary>
		private static uint Multiply(uint x, uint y)
		{
			ulong wide = x; return (uint)((wide * y) % LargePrime);
		}

		/// <summary>
		/// Raises each half to the 17th power modulo LargePrime: four squarings give x^16, and one
		/// more multiply gives x^17. It then interleaves the little-endian bytes of the two
		/// results, with even indices from low's result and odd indices from high's. So bytes 4 and
		/// 6 are bytes 2 and 3 of low's result, and byte 5 is byte 2 of high's.
		/// </summary>
		private static byte[] DecodeTrialKey(uint low, uint high)
		{
			uint Y1, Y2;
			uint X = low;
			X = Multiply(X, X);
			X = Multiply(X, X);
			X = Multiply(X, X);
			X = Multiply(X, X);
			Y1 = Multiply(X, low);
			X = high;
			X = Multiply(X, X);
			X = Multiply(X, X);
			X = Multiply(X, X);
			X = Multiply(X, X);
			Y2 = Multiply(X, high);
			byte[] O = new byte[8];
			for (int i = 0; i < 8; i += 2)
			{
				O[i] = (byte)(Y1 & 0xff);
				Y1 >>= 8;
			}
			for (int i = 1; i < 8; i += 2)
			{
				O[i] = (byte)(Y2 & 0xff);
				Y2 >>= 8;
			}
			return O;
		}

		/// <summary>
		/// Accepts only a 23-character key that splits on dashes into four numeric groups, such as
		/// four five-digit groups. Any other shape or a parse failure gives null.
		/// </summary>
		private static byte[] DecodeTrialKey(string key)
		{
			string[] parts;
			uint Y1, Y2;
			if (key == null)
				return null;
			if (key.Length != 23)
				return null;
			parts = key.Split(new char[] { '-' });
			if (parts.Length != 4)
				return null;
			try
			{
				// Groups 0 and 2 supply the low 16 bits, and groups 1 and 3 are shifted into the
				// high 16 bits. Non-digits or uint overflow land in the catch and give null.
				Y1 = uint.Parse(parts[0]) + (uint.Parse(parts[1]) << 16);
				Y2 = uint.Parse(parts[2]) + (uint.Parse(parts[3]) << 16);
			}
			catch
			{
				return null;
			}
			// The second word is stored XORed with the first, so the XOR is undone here before
			// decoding.
			Y2 ^= Y1;
			return DecodeTrialKey(Y1, Y2);
		}

		#endregion

		/// <summary>
		/// Returns 0 for a valid, current trial key. Returns 1 when now lies before the issue time
		/// or more than TrialDays after it, and 2 when this build is more than two years old.
		/// Returns 3 for a malformed key, wrong marker bytes or any exception.
		/// </summary>
		internal static int CheckTrialKey(string key)
		{
			byte[] data;
			DateTime utc, buildDate;
			int build;
			int n;
			DateTime issueDate;
			try
			{
				data = DecodeTrialKey(key);
				if (data == null)
				{
					return 3;
				}
				// Bytes 4 to 6 act as a fixed marker, and a decoded key lacking it is treated as
				// malformed.
				if (data[4] != PubKey[0])
				{
					return 3;
				}
				if (data[5] != PubKey[1])
				{
					return 3;
				}
				if (data[6] != (byte)'N')
				{
					return 3;
				}
				utc = DateTime.UtcNow;
				buildDate = utc;
				try
				{
					build = Assembly.GetExecutingAssembly().GetName().Version.Build;
					// The build number encodes a day: build / 1000 is years after 2000 and build %
					// 1000 is the day of that year, so build 5123 gives day 123 of the fifth year.
					// If the version cannot be read, buildDate stays at now and the age test
					// passes.
					buildDate = new DateTime(build / 1000 + 2000, 1, 1).AddDays(build % 1000 - 1);
				}
				catch
				{
				}
				// The build-age test runs before the key's own window, so an old build reports 2
				// even with a fresh key.
				if ((utc - buildDate).TotalDays > 365.0 * 2.0)
				{
					return 2;
				}
				// Bytes 0 to 3 form a little-endian count of seconds, added to the fixed epoch
				// below to give the issue time.
				n = data[0] + (data[1] << 8) + (data[2] << 16) + (data[3] << 24);
				issueDate = new DateTime(2002, 9, 17).AddSeconds(n);
				if (utc < issueDate)
				{
					return 1;
				}
				if (utc > issueDate.AddDays(TrialDays))
				{
					return 1;
				}
				return 0;
			}
			catch
			{
			}
			return 3;
		}

		/// <summary>
		/// Multiplies two 64-bit values into a 128-bit product, built from four 32-bit partial
		/// products and held as high (upper bits) and R (lower bits). It then reduces the product
		/// modulo Modulus64 by dividing the upper part by ModulusHigh + 1. The matching multiples
		/// of ModulusHigh and ModulusLow are subtracted, borrowing between the halves when the low
		/// subtraction would go negative.
		/// </summary>
		private static ulong MultiplyModulus(ulong X, ulong Q)
		{
			ulong Y1, Y2;
			ulong X1 = (uint)(X & 0xffffffff);
			ulong X2 = (uint)(X >> 32);
			uint Q1 = (uint)(Q & 0xffffffff);
			uint Q2 = (uint)(Q >> 32);
			ulong XQ1 = X1 * Q1;
			ulong XQ2 = X1 * Q2 + X2 * Q1;
			ulong XQ3 = X2 * Q2;
			ulong R = XQ1 & 0xffffffff;
			Y1 = (XQ2 & 0xffffffff) + (XQ1 >> 32);
			R += (Y1 & 0xffffffff) << 32;
			ulong high = (Y1 >> 32) + (XQ2 >> 32) + XQ3;
			ulong R2;
			if (high > Modulus64)
				high -= Modulus64;
			// Dividing by ModulusHigh + 1 keeps the estimated quotient from exceeding the true
			// one; the loop below removes any excess still at or above the modulus.
			R2 = high / (ModulusHigh + 1);
			high -= R2 * ModulusHigh;
			Y1 = R2 * ModulusLow;
			if ((Y1 & 0xffffffff) > (R >> 32))
			{
				R += (0x100000000 - (Y1 & 0xffffffff)) << 32;
				high--;
			}
			else
				R -= (Y1 & 0xffffffff) << 32;
			high -= (Y1 >> 32);
			while (high >= ModulusHigh)
			{
				high -= ModulusHigh;
				if (ModulusLow > (R >> 32))
				{
					R += (0x100000000UL - (ulong)ModulusLow) << 32;
					high--;
				}
				else
					R -= ((ulong)ModulusLow) << 32;
			}
			if (high == ModulusHigh)
			{
				high = 0;
				R -= ModulusLow;
			}
			// The second reduction step works on the middle 64 bits, formed from the remaining
			// high word and the top half of R.
			Y1 = (high << 32) + (R >> 32);
			R2 = Y1 / (ModulusHigh + 1);
			Y1 -= R2 * ModulusHigh;
			R = ((Y1 & 0xffffffff) << 32) + (R & 0xffffffff) - R2 * ModulusLow;
			// This final correction brings the result into the range 0 to Modulus64 - 1.
			while (R >= Modulus64)
				R -= Modulus64;
			return R;
		}

		/// <summary>
		/// Returns null when key is not GUID text. Otherwise it reads the GUID as two 64-bit
		/// numbers and raises each to the same fixed power modulo Modulus64 with a
		/// square-and-multiply chain. Their little-endian bytes are then interleaved into 16 bytes,
		/// with even indices from the first number and odd indices from the second.
		/// </summary>
		private static byte[] ComputeKeySignature(string key)
		{
			Guid guid;
			try
			{
				guid = new Guid(key);
			}
			catch
			{
				return null;
			}
			byte[] bytes = guid.ToByteArray();

			ulong Y1, Y2;
			ulong X1 = BitConverter.ToUInt32(bytes, 0);
			ulong X2 = BitConverter.ToUInt16(bytes, 4);
			ulong X3 = BitConverter.ToUInt16(bytes, 6);
			// ToByteArray stores the first three GUID fields little-endian but the last eight
			// bytes in text order, so those eight are reversed before being read. With a
			// little-endian BitConverter, Y1 equals the first sixteen hex digits of the GUID text
			// and Y2 the last sixteen, each read as one number.
			Array.Reverse(bytes, 8, 8);
			ulong X4 = BitConverter.ToUInt32(bytes, 8);
			ulong X5 = BitConverter.ToUInt32(bytes, 12);
			Y1 = X3 + (X2 << 16) + (X1 << 32);
			Y2 = X4 + (X5 << 32);

			ulong Power = MultiplyModulus(Y1, Y1); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Y1 = MultiplyModulus(Power, Y1); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Y1 = MultiplyModulus(Power, Y1); Power = MultiplyModulus(Power, Power); Y1 = MultiplyModulus(Power, Y1); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Y1 = MultiplyModulus(Power, Y1); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Y1 = MultiplyModulus(Power, Y1);
			Power = MultiplyModulus(Y2, Y2); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Y2 = MultiplyModulus(Power, Y2); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Y2 = MultiplyModulus(Power, Y2); Power = MultiplyModulus(Power, Power); Y2 = MultiplyModulus(Power, Y2); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Y2 = MultiplyModulus(Power, Y2); Power = MultiplyModulus(Power, Power); Power = MultiplyModulus(Power, Power); Y2 = MultiplyModulus(Power, Y2);

			byte[] ChkSig = new byte[16];
			for (int i = 0; i < 16; i += 2)
			{
				ChkSig[i] = (byte)(Y1 & 0xff);
				Y1 >>= 8;
			}
			for (int i = 1; i < 16; i += 2)
			{
				ChkSig[i] = (byte)(Y2 & 0xff);
				Y2 >>= 8;
			}

			return ChkSig;

		}

		/// <summary>
		/// Returns true only when the key's signature carries the expected marker bytes, matches a
		/// hash of user plus company, and has an expiry no earlier than this assembly's build
		/// numbers. Any exception yields false, such as a null signature from a bad key or a divide
		/// by zero when user and company are both empty.
		/// </summary>
		internal static bool CheckFullLicense(string user, string company, string key)
		{
			try
			{
				byte[] ChkSig = ComputeKeySignature(key);
				if (PubKey[0] != ChkSig[0])
				{
					return false;
				}
				if (PubKey[1] != ChkSig[1])
				{
					return false;
				}
				// Byte 2 must be one of the four letters in this string.
				if ("PACS".IndexOf((char)ChkSig[2]) < 0)
				{
					return false;
				}
				string text = user + company;
				int length = text.Length;
				text += new string('q', Math.Max(0, 16 - text.Length));
				uint X = 0;
				// A position-weighted character sum seeds W; for "ab" it is 1*97 + 2*98 = 293.
				for (int tempCount = 0;
				     tempCount < length; tempCount++)
				{
					X += (uint)((1 + tempCount) * text[tempCount]);
				}
				uint W = X;
				uint Z = 521288629;
				byte[] Y = new byte[4];
				for (int i = 0; i < 4; i++)
				{
					Y[i] = 0;
				}
				// Two 16-bit generators are stepped 400 times in all. Each step picks a character
				// by index I % length and XORs it into one of four bytes, which must equal
				// signature bytes 4 to 7. Convert.ToByte throws for characters above 255, and the
				// outer catch turns that into false.
				for (int round = 0; round < 100; round++)
				{
					for (int i = 0; i < 4; i++)
					{
						W = 36969 * (W & 0xffff) + (W >> 16);
						Z = 18000 * (Z & 0xffff) + (Z >> 16);
						uint I = ((W << 16) + (Z & 0xffff)) & 0x7fffffff;
						Y[i] ^= Convert.ToByte(text[(int)(I % length)]);
					}
				}
				for (int i = 0; i < 4; i++)
				{
					if (Y[i] != ChkSig[4 + i])
						return false;
				}

				// Bytes 12 to 15 form a little-endian day count, added to the fixed epoch to give
				// the expiry date.
				int days = ChkSig[12] + (ChkSig[13] + (ChkSig[14] + (ChkSig[15] << 8) << 8) << 8);
				DateTime expiryDate = new DateTime(2002, 9, 17).AddDays(days);

				int build = 0;
				Assembly assembly = Assembly.GetExecutingAssembly();
				try
				{
					// Prefers the file's product build number and falls back to the assembly
					// version's build when the file version cannot be read.
					FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(assembly.Location);
					build = versionInfo.ProductBuildPart;
				}
				catch
				{
					build = Assembly.GetExecutingAssembly().GetName().Version.Build;
				}
				int expiryBuild;
				// Builds below 60000 are compared in year-and-day-of-year form, and others in
				// year-month-day form. Day 45 of the sixth year after 2000 gives 6045 in the first
				// form; month 2, day 14 of that year gives 60214 in the second.
				if (build < 60000)
					expiryBuild = ((expiryDate.Year - 2000) * 1000 + expiryDate.DayOfYear);
				else
					expiryBuild = ((expiryDate.Year - 2000) * 10000 + expiryDate.Month * 100 + expiryDate.Day);
				// The license is rejected when this build is newer than the expiry encoded in the
				// same form.
				if (expiryBuild < build)
					return false;

				string version = string.Empty;
				try
				{
					// The third part of the file version is checked against the expiry too. A
					// missing attribute, a version that is not four dotted parts, or a non-numeric
					// third part rejects the license.
					object[] attributes = Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(AssemblyFileVersionAttribute), true);
					if (attributes.Length == 0)
						return false;
					AssemblyFileVersionAttribute attribute = (AssemblyFileVersionAttribute)attributes[0];
					version = attribute.Version;
					string[] parts = version.Split(new char[] { '.' });
					if (parts.Length != 4)
						return false;
					{
						int buildPart; if (!int.TryParse(parts[2], out buildPart)) return false;
						if (expiryBuild < buildPart)
							return false;
					}
				}
				catch
				{
					return false;
				}
				return true;
			}
			catch (Exception)
			{
			}
			return false;
		}


		#endregion

		/// <summary>
		/// Checks the user, company and key stored in the registry; empty settings fail inside
		/// CheckFullLicense.
		/// </summary>
		bool HasStoredLicense()
		{
			return CheckFullLicense(GetSetting("LicensedUser"), GetSetting("LicensedCompany"), GetSetting("LicenseKey"));
		}

		private static bool IsRunningOnMono()
		{
			return Type.GetType("Mono.Runtime") != null;
		}
		private static bool IsInSqlServer()
		{
			return Microsoft.SqlServer.Server.SqlContext.IsAvailable;
		}

		/// <summary>
		/// Returns a full license or null. At run time inside SQL Server, and not on Mono, it
		/// returns a DesignLicense with an empty key without checking anything. Otherwise at run
		/// time it looks for a saved key. At design time it accepts the registry license and saves
		/// its key into the context so the build can embed it.
		/// </summary>
		private System.ComponentModel.License GetFullLicense(LicenseContext context, Type type)
		{
			if (context.UsageMode == LicenseUsageMode.Runtime)
			{
				if (IsRunningOnMono() || !IsInSqlServer())
				{
					Assembly licensedAssembly = null;
					licensedAssembly = System.Reflection.Assembly.GetEntryAssembly();
					// With no entry assembly, the licensed assembly is the first loaded
					// non-dynamic one whose manifest has a resource named after its simple name
					// plus ".dll.licenses".
					if (licensedAssembly == null)
					{
						Type roleEnvironment = Type.GetType("Microsoft.WindowsAzure.ServiceRuntime.RoleEnvironment");
						bool isAzure = false;
						if (roleEnvironment != null)
						{
							try
							{
								isAzure = (bool)roleEnvironment.GetMethod("get_IsAvailable").Invoke(null, new object[] { });
							}
							catch
							{
							}
						}
						Assembly[] assemblies = AppDomain.CurrentDomain.GetAssemblies();
						for (int i = 0; i < assemblies.Length; i++)
						{
							Assembly candidate = assemblies[i];
							// Dynamic assemblies are skipped because listing their manifest
							// resources throws NotSupportedException.
							if (candidate is System.Reflection.Emit.AssemblyBuilder)
								continue;
							string resourceName = candidate.FullName.Substring(0, candidate.FullName.IndexOf(',')) + ".dll";
							try
							{
								if (Array.IndexOf(candidate.GetManifestResourceNames(), resourceName + ".licenses") >= 0)
								{
									licensedAssembly = candidate; break;
								}
							}
							catch
							{
							}
						}
					}
					string savedKey = null;
					try
					{
						savedKey = context.GetSavedLicenseKey(type, licensedAssembly);
					}
					catch
					{
					}
					// If the licensed assembly yields no key, every loaded assembly that
					// references this library by full name is asked in turn.
					if (savedKey == null)
					{
						Assembly thisAssembly = Assembly.GetExecutingAssembly();
						Assembly[] loaded = AppDomain.CurrentDomain.GetAssemblies();
						for (int i = 0; i < loaded.Length; i++)
						{
							Assembly candidate = loaded[i];
							bool referencesLibrary = false;
							AssemblyName[] references = candidate.GetReferencedAssemblies();
							for (int j = 0; j < references.Length; j++)
							{
								if (references[j].FullName == thisAssembly.FullName)
								{
									referencesLibrary = true; break;
								}
							}
							if (referencesLibrary)
							{
								try
								{
									savedKey = context.GetSavedLicenseKey(type, candidate);
								}
								catch
								{
								}
							}
						}
					}
					if (savedKey != null)
					{
						DesignLicense license = new DesignLicense(savedKey);
						// Only a saved key with the fixed full-license prefix counts; any other
						// saved key falls through to null, so the trial path decides.
						if (savedKey.StartsWith("Fully licensed component library."))
							return license;
					}
					else
					{
						// Without any saved key, the registry license is accepted at run time only
						// when License.AllowDesignTimeLicenseAtRuntime is set.
						bool allowed = License.AllowDesignTimeLicenseAtRuntime && HasStoredLicense();
						if (allowed)
						{
							return new DesignLicense(GetSetting("LicensedUser"), GetSetting("LicensedCompany"), true);
						}
					}
				}
				else
					return new DesignLicense(string.Empty);
			}
			else
			{
				bool hasLicense;
				hasLicense = HasStoredLicense();
				if (hasLicense)
				{
					DesignLicense license = new DesignLicense(GetSetting("LicensedUser"), GetSetting("LicensedCompany"), false);
					context.SetSavedLicenseKey(type, license.LicenseKey);
					return license;
				}
			}
			return null;
		}

		/// <summary>
		/// Returns an evaluation license or null, or throws when allowExceptions is set. At run
		/// time inside SQL Server it returns an EvaluationLicense without checking a key. Elsewhere
		/// it uses the key saved for the entry assembly, or the registry's EvaluationLicense value
		/// when none is saved.
		/// </summary>
		private System.ComponentModel.License GetTrialLicense(LicenseContext context, Type type, bool allowExceptions)
		{
			if (context.UsageMode == LicenseUsageMode.Runtime)
			{
				if (Microsoft.SqlServer.Server.SqlContext.IsAvailable)
				{
					return new EvaluationLicense();
				}
				string key = null;
				bool fromSavedKey = false;
				try
				{
					Assembly entryAssembly = Assembly.GetEntryAssembly();
					key = context.GetSavedLicenseKey(type, entryAssembly);
					// fromSavedKey is reset below when the saved key is null, so it stays true
					// only for a non-null saved key.
					fromSavedKey = true;
				}
				catch
				{
				}
				if (key == null)
				{
					fromSavedKey = false;
					key = GetSetting("EvaluationLicense");
				}
				int status = CheckTrialKey(key);
				if (status == 0)
				{
					context.SetSavedLicenseKey(type, "DesignOnly");
					if (fromSavedKey)
						return new EvaluationLicense(key);
					return new EvaluationLicense();
				}
				// Statuses 1 and 2 get their own messages; status 3 falls through to null and
				// leaves the message to GetLicense.
				if (status == 1)
				{
					if (allowExceptions)
						throw new LicenseException(this.GetType(), this, "This evaluation version of the Quantex Numerical Libraries " + "for .NET has expired. Please use the License Manager application or visit " + "http://www.numerics-vendor.example to obtain a full license.");
					return null;
				}
				if (status == 2)
				{
					if (allowExceptions)
						throw new LicenseException(this.GetType(), this, "This evaluation version of the Quantex Numerical Libraries " + "for .NET is out of date. Please visit " + "http://www.numerics-vendor.example to obtain the latest evaluation version.");
					return null;
				}
			}
			else
			{
				// At design time only the registry key is consulted, and a valid one is saved into
				// the context for the build.
				string key = GetSetting("EvaluationLicense");
				if (string.IsNullOrEmpty(key))
				{
					if (allowExceptions)
						throw new LicenseException(this.GetType(), this, "A license for the Quantex Numerical Libraries for .NET could not be found. " + "Please use the License Manager application to request a trial key, or visit " + "http://www.numerics-vendor.example to obtain a full license.");
					return null;
				}
				int status = CheckTrialKey(key);
				bool isValid = status == 0;
				if (isValid)
				{
					EvaluationLicense license = new EvaluationLicense(key);
					context.SetSavedLicenseKey(type, license.LicenseKey);
					return license;
				}
			}
			return null;
		}

		/// <summary>
		/// Tries the full license before the trial, so a valid full license always wins. When both
		/// return null, allowExceptions decides between the generic LicenseException and null. The
		/// trial path may already have thrown a more specific exception.
		/// </summary>
		public override System.ComponentModel.License GetLicense(LicenseContext context, Type type, object instance,
			bool allowExceptions)
		{
			System.ComponentModel.License license = GetFullLicense(context, type);
			if (license == null)
			{
				license = GetTrialLicense(context, type, allowExceptions);
			}
			System.ComponentModel.License RV = license;
			if (RV != null)
				return RV;
			if (allowExceptions)
				throw new LicenseException(this.GetType(), this,
					"A license for the Quantex Numerical Libraries " +
					"for .NET could not be found. Please see the ReadMe.htm file for instructions " +
					"to enable the license in your project, use the License Manager application to verify that you have a valid license, " +
					"or visit http://www.numerics-vendor.example to obtain a license.");
			return null;
		}
	}
}
