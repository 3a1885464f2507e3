/*
 * Tests INIDatei against a temporary file: an empty path is rejected, writes replace values
 * regardless of letter case, and single keys or whole sections can be deleted, checked both
 * through WertLesen and the raw file text.
 */
using System.IO;
using Xunit;

namespace syrora.Setup.Tests
{
    public class INIDateiTests
    {
        /// <summary>
        /// xUnit builds a new class instance for each test, so every test gets its own random,
        /// initially absent file.
        /// </summary>
        private readonly string Pfad = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".ini");

        [Fact]
        public void LeererPfadUndFehlendeDateiWerdenAbgewiesen()
        {
            var ini = new INIDatei("");
            // An empty path makes every write and delete return false.
            Assert.False(ini.WertSchreiben("Sektion", "Schlüssel", "Wert"));
            Assert.False(ini.SchlüsselLöschen("Sektion", "Schlüssel"));
            Assert.False(ini.SektionLöschen("Sektion"));
            Assert.Equal("", ini.WertLesen("Sektion", "Schlüssel", "Standard"));
            // Eine fehlende Datei gibt "" zurück, nicht den Standardwert.
            Assert.Equal("", new INIDatei(Pfad).WertLesen("Sektion", "Schlüssel", "Standard"));
            // Reading alone never creates the file.
            Assert.False(File.Exists(Pfad));
        }

        [Fact]
        public void WertSchreibenErsetztUndWertLesenLiestZurück()
        {
            var ini = new INIDatei(Pfad);
            Assert.True(ini.WertSchreiben("Version", "LG", "1"));
            // Section and key names match case-insensitively, so this replaces the value written
            // before rather than adding a second entry.
            Assert.True(ini.WertSchreiben("version", "lg", "2025.1"));
            Assert.Equal("2025.1", ini.WertLesen("Version", "LG", "Standard"));
            Assert.Equal("Standard", ini.WertLesen("Version", "Zertifikat", "Standard"));
        }

        [Fact]
        public void SchlüsselLöschenEntferntNurDenSchlüssel()
        {
            var ini = new INIDatei(Pfad);
            ini.WertSchreiben("Version", "LG", "2025.1");
            ini.WertSchreiben("Version", "Zertifikat", "31.12.2025");
            Assert.True(ini.SchlüsselLöschen("Version", "LG"));
            // The whole line goes, not just its value.
            Assert.DoesNotContain("LG", File.ReadAllText(Pfad));
            Assert.Equal("31.12.2025", ini.WertLesen("Version", "Zertifikat"));
        }

        [Fact]
        public void SektionLöschenEntferntAlleSchlüsselDerSektion()
        {
            var ini = new INIDatei(Pfad);
            ini.WertSchreiben("Version", "LG", "2025.1");
            ini.WertSchreiben("Version", "Zertifikat", "31.12.2025");
            ini.WertSchreiben("ZertifikatManager", "setup", "heute");
            Assert.True(ini.SektionLöschen("Version"));
            // Exact text: only the other section remains, with CRLF line endings and no blank
            // line.
            Assert.Equal("[ZertifikatManager]\r\nsetup=heute\r\n", File.ReadAllText(Pfad));
        }
    }
}
