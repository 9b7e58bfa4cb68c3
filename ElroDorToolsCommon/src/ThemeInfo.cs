using Microsoft.Win32;

namespace ElroDor.Tools.Common
{
    public class ThemeInfo
    {
        private string _FileName;

        /// <summary>
        /// The path of the visual-style file of the current Windows theme, as Windows keeps it in
        /// the current user's registry; null when it is absent.
        /// </summary>
        public string FileName
        {
            get
            {
                return _FileName;
            }
        }

        public static ThemeInfo CurrentTheme
        {
            get
            {
                ThemeInfo Current = new ThemeInfo();
                Current._FileName = Registry.GetValue(@"HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\ThemeManager", "DllName", null) as string;
                return Current;
            }
        }
    }
}
