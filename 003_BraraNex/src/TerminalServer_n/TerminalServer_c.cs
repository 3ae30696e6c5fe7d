/*
 * Reports whether the operating system has the Terminal Services suite, using a suite-mask version
 * check, and reads the session id of the current process.
 */
using System.Diagnostics;

namespace TerminalServer_n
{
	public class TerminalServer_c
	{

		public TerminalServer_c()
		{
		}

		public static bool AreWeRunningTerminalServices()
		{
			NativeStructs.OSVERSIONINFOEX osVersion = new NativeStructs.OSVERSIONINFOEX();
			osVersion.dwOSVersionInfoSize = (uint)NativeStructs.OSVERSIONINFOEX.SizeOf;
			osVersion.wSuiteMask = (ushort)NativeEnums.PRODUCT_MASK.VER_SUITE_TERMINAL;

			// Initialize the condition mask.
			ulong dwlConditionMask = 0;
			// With VER_AND, every bit set in wSuiteMask must be present for the check to succeed.
			dwlConditionMask = NativeMethods.VerSetConditionMask(dwlConditionMask,
				(uint)NativeEnums.VER_MASK.VER_SUITENAME, (byte)NativeEnums.VER_COND.VER_AND);


			// Perform the test.
			return NativeMethods.VerifyVersionInfo(ref osVersion,
				(uint)NativeEnums.VER_MASK.VER_SUITENAME, dwlConditionMask);
		}

		public static bool GetSessionId(out uint sessionId)
		{
			sessionId = 0;
			bool successfully = true;
			Process process = Process.GetCurrentProcess();
			try
			{
				// Reading SessionId can throw; the method then returns false and leaves sessionId
				// at 0.
				sessionId = (uint)process.SessionId;
			}
			catch
			{
				successfully = false;
			}
			return successfully;
		}

	}
}
