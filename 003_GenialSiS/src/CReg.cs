using Microsoft.Win32;

namespace GenialSiS
{
    /// <summary>The registry calls behind the "certify with" context-menu entry.</summary>
    internal class CReg
    {
        public RegistryKey HkeyClassesRoot
        {
            get { return Registry.ClassesRoot; }
        }

        public void CreateSubKey(RegistryKey root, string path)
        {
            root.CreateSubKey(path).Close();
        }

        /// <summary>A key that isn't there is no error.</summary>
        public void DeleteSubKey(RegistryKey root, string path)
        {
            root.DeleteSubKey(path, false);
        }

        public void WriteValue(RegistryKey root, string path, string name, string value)
        {
            using (var key = root.CreateSubKey(path))
                key.SetValue(name, value);
        }
    }
}
