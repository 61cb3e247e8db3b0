/*
 * Reads and writes keys in the INI file at path through the kernel32 profile-string functions, so
 * it runs only on Windows; each call opens the file anew.
 */
using System.Text;

using System.Runtime.InteropServices;

namespace SysAdmin
{
    public class clsINI
    {        
        public string path;

        [DllImport("kernel32")]
        private static extern long WritePrivateProfileString(string section, string key, string val, string filePath);
        [DllImport("kernel32")]
        private static extern int GetPrivateProfileString(string section, string key, string def, System.Text.StringBuilder retVal, int size, string filePath);
                
        
        public clsINI(string INIPath)
        {
            path = INIPath;
        }

        public void IniWriteValue(string Section, string Key, string Value)
        {
            WritePrivateProfileString(Section, Key, Value, this.path);
        }

        public string IniReadValue(string Section, string Key)
        {
            // A missing key yields the empty default, so it cannot be told apart from an empty
            // value; the 255-character buffer caps values at 254 characters.
            System.Text.StringBuilder temp = new System.Text.StringBuilder(255);
            int i = GetPrivateProfileString(Section, Key, "", temp, 255, this.path);
            return temp.ToString();
        }
    }
}
