using System.Runtime.InteropServices;
using System.Text;

namespace Ini_n
{
	/// <summary>Reads values of an INI file through kernel32.</summary>
	public class IniFile_c
	{
		private readonly string m_path;

		[DllImport("kernel32")]
		private static extern int GetPrivateProfileString(string section, string key, string def, StringBuilder retVal, int size, string filePath);

		public IniFile_c(string iniPath)
		{
			m_path = iniPath;
		}

		/// <summary>The value of the key in the section; "" when either is missing.</summary>
		public string IniReadValue(string section, string key)
		{
			StringBuilder valore = new StringBuilder(255);
			GetPrivateProfileString(section, key, "", valore, 255, m_path);
			return valore.ToString();
		}
	}
}
