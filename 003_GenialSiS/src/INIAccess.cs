/*
 * Reads, writes and deletes entries in Windows INI files through the Win32 private-profile
 * functions. Every public method calls one of two kernel32 imports, and nulls passed as section,
 * key or value switch those functions into listing or deletion modes.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;

namespace GenialSiS
{
    internal static class INIAccess
    {
        [DllImport("kernel32", EntryPoint = "WritePrivateProfileStringW", ExactSpelling = true, CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern int WritePrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpString, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);
        [DllImport("kernel32", EntryPoint = "GetPrivateProfileStringW", ExactSpelling = true, CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern int GetPrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpDefault, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

        public static string INIRead(string INIPath, string SectionName, string KeyName, string DefaultValue)
        {
            int retval;
            // The native call fills this 1024-character buffer in place, so longer values come
            // back truncated.
            string ReturnValue = Strings.Space(1024);
            retval = GetPrivateProfileString(ref SectionName, ref KeyName, ref DefaultValue, ref ReturnValue, ReturnValue.Length, ref INIPath);
            // retval counts the characters copied, without the terminator. A missing key with
            // default "abc" gives 3 and returns "abc".
            if (retval > 0)
                return ReturnValue.Substring(0, retval);
            else
            {
                return "";
            }
        }

        public static string INIRead(string INIPath, string SectionName, string KeyName)
        {
            return INIRead(INIPath, SectionName, KeyName, "");
        }

        public static string INIRead(string INIPath, string SectionName)
        {
            // With a null key, Windows returns every key name in the section, separated by null
            // characters.
            return INIRead(INIPath, SectionName, null, "");
        }

        public static string INIRead(string INIPath)
        {
            // With a null section, Windows returns every section name, null-separated.
            return INIRead(INIPath, null, null, "");
        }

        public static void INIWrite(string INIPath, string SectionName, string KeyName, string TheValue)
        {
            // The return value is ignored, so a failed write goes unnoticed by callers.
            WritePrivateProfileString(ref SectionName, ref KeyName, ref TheValue, ref INIPath);
        }

        public static void INIDelete(string INIPath, string SectionName, string KeyName)
        {
            string Temp = null;
            // A null value tells Windows to remove this key.
            WritePrivateProfileString(ref SectionName, ref KeyName, ref Temp, ref INIPath);
        }

        public static void INIDelete(string INIPath, string SectionName)
        {
            string Temp = null;
            string Temp2 = null;
            // A null key name tells Windows to remove the whole section with all its keys.
            WritePrivateProfileString(ref SectionName, ref Temp, ref Temp2, ref INIPath);
        }
    }

}
