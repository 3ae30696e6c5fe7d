/*
 * Declares the managed layout of the Win32 OSVERSIONINFOEX structure for platform calls. It uses
 * sequential Unicode layout and a fixed 128-character service pack string so the marshalled size
 * matches the native structure. SizeOf returns that size for dwOSVersionInfoSize, which the native
 * call requires to be filled in.
 */
using System.Runtime.InteropServices;

namespace TerminalServer_n
{
    //Declare the structures needed
    internal static class NativeStructs
    {
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct OSVERSIONINFOEX
        {
            public uint dwOSVersionInfoSize;
            public uint dwMajorVersion;
            public uint dwMinorVersion;
            public uint dwBuildNumber;
            public uint dwPlatformId;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)]
            public string szCSDVersion;
            public ushort wServicePackMajor;
            public ushort wServicePackMinor;
            public ushort wSuiteMask;
            public byte wProductType;
            public byte wReserved;

            public static int SizeOf
            {
                get
                {
                    return Marshal.SizeOf(typeof(OSVERSIONINFOEX));
                }
            }
        }


    }
}
