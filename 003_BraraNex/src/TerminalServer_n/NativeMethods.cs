/*
 * Declares the kernel32 imports and constants used to ask Windows whether the terminal-services
 * suite is present. VerSetConditionMask builds the comparison mask that VerifyVersionInfo checks
 * an OSVERSIONINFOEX against. NativeEnums supplies the suite bit, the suite-name type mask and the
 * AND comparison.
 */
using System.Runtime.InteropServices;

namespace TerminalServer_n
{
	internal static class NativeMethods
	{
		[DllImport("kernel32.dll")]
		internal static extern ulong VerSetConditionMask(ulong dwlConditionMask, uint dwTypeBitMask, byte dwConditionMask);

		[DllImport("kernel32.dll", EntryPoint = "VerifyVersionInfoW", CharSet = CharSet.Unicode)]
		[return: MarshalAs(UnmanagedType.Bool)]
		internal static extern bool VerifyVersionInfo(ref NativeStructs.OSVERSIONINFOEX lpVersionInfo, uint dwTypeMask, ulong dwlConditionMask);
	}

	internal static class NativeEnums
	{
		internal enum PRODUCT_MASK : uint
		{
			VER_SUITE_TERMINAL = 0x00000010
		}

		internal enum VER_MASK : uint
		{
			VER_SUITENAME = 0x00000040
		}

		internal enum VER_COND : byte
		{
			VER_AND = 6
		}
	}
}
