/*
 * Writes or deletes the DllName value under the current user's ThemeManager key, which
 * ThemeInfo.CurrentTheme reads, and checks what the theme helpers return for each value. xUnit
 * creates a new instance for each test and calls Dispose after it, so the value never carries from
 * one test to the next.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using Xunit;
using static ElroDor.Tools.Common.CommonTools;

namespace ElroDor.Tools.Common.Tests
{
    /// <summary>
    /// IsBasicTheme and GetAeroAreaColor, through ThemeInfo and the current user's registry value
    /// that names the visual-style file. Each test sets the value it needs and removes it after.
    /// </summary>
    public class ThemeTests : IDisposable
    {
        private const string Key = @"Software\Microsoft\Windows\CurrentVersion\ThemeManager";

        /// <summary>
        /// Null deletes the value, with false making a missing value no error; any other path is
        /// stored as a string.
        /// </summary>
        private static void SetTheme(string FileName)
        {
            using (RegistryKey ThemeManager = Registry.CurrentUser.CreateSubKey(Key))
            {
                if (FileName == null)
                    ThemeManager.DeleteValue("DllName", false);
                else
                    ThemeManager.SetValue("DllName", FileName);
            }
        }

        public void Dispose()
        {
            SetTheme(null);
        }

        [Fact]
        public void IsBasicThemeWhenTheThemeFileIsAeroInAnAeroFolder()
        {
            // IsBasicTheme needs both the Aero folder and the Aero.msstyles file name; a different
            // folder, a different file or no value gives false.
            SetTheme("/Windows/Resources/Themes/Aero/Aero.msstyles");
            Assert.Equal("/Windows/Resources/Themes/Aero/Aero.msstyles", ThemeInfo.CurrentTheme.FileName);
            Assert.True(IsBasicTheme);
            SetTheme("/Windows/Resources/Themes/Other/Aero.msstyles");
            Assert.False(IsBasicTheme);
            SetTheme("/Windows/Resources/Themes/Aero/Luna.msstyles");
            Assert.False(IsBasicTheme);
            SetTheme(null);
            Assert.Null(ThemeInfo.CurrentTheme.FileName);
            Assert.False(IsBasicTheme);
        }

        [Fact]
        public void GetAeroAreaColorGivesTheAeroColourWhenAeroIsOn()
        {
            // With the second argument true, the third comes back regardless of the first, and
            // Black when it is left out.
            Assert.Equal(Color.Red, GetAeroAreaColor(false, true, Color.Red));
            Assert.Equal(Color.Black, GetAeroAreaColor(true, true));
        }

        [Fact]
        public void GetAeroAreaColorGivesTheBasicThemeColours()
        {
            SetTheme("/Windows/Resources/Themes/Aero/Aero.msstyles");
            Assert.Equal(ActiveBasicThemeColor, GetAeroAreaColor(true));
            Assert.Equal(DeactiveBasicThemeColor, GetAeroAreaColor(false, false, Color.Red));
        }

        [Fact]
        public void GetAeroAreaColorGivesTheCaptionColoursOtherwise()
        {
            // With no theme value set in this test, the active and inactive caption colours come
            // back.
            Assert.Equal(SystemColors.ActiveCaption, GetAeroAreaColor(true));
            Assert.Equal(SystemColors.InactiveCaption, GetAeroAreaColor(false));
        }
    }
}
