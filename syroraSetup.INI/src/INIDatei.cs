using System.Runtime.InteropServices;
using Microsoft.VisualBasic;

namespace syrora.Setup
{
    public class INIDatei
    {
        public string Pfad;

        /// <summary>
        /// The ANSI entry points with VBByRefStr marshal each string as a mutable byte buffer, so
        /// non-ANSI characters may not survive.
        /// </summary>
        [DllImport("kernel32", SetLastError = true, EntryPoint = "GetPrivateProfileStringA")]
        private static extern int GetPrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpDefault, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

        [DllImport("kernel32", SetLastError = true, EntryPoint = "WritePrivateProfileStringA")]
        private static extern int WritePrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpString, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

        /// <summary>
        /// Same export as WritePrivateProfileStringA; passing 0 for both the key and the value
        /// makes the API remove the whole section.
        /// </summary>
        [DllImport("kernel32", SetLastError = true, EntryPoint = "WritePrivateProfileStringA")]
        private static extern int DeletePrivateProfileSection([MarshalAs(UnmanagedType.VBByRefStr)] ref string Section, int NoKey, int NoSetting, [MarshalAs(UnmanagedType.VBByRefStr)] ref string FileName);

        /// <summary>
        /// Same export as WritePrivateProfileStringA; passing 0 for the value makes the API
        /// remove the key.
        /// </summary>
        [DllImport("kernel32", SetLastError = true, EntryPoint = "WritePrivateProfileStringA")]
        private static extern int DeletePrivateProfileKey([MarshalAs(UnmanagedType.VBByRefStr)] ref string Section, [MarshalAs(UnmanagedType.VBByRefStr)] ref string Key, int NoSetting, [MarshalAs(UnmanagedType.VBByRefStr)] ref string FileName);


        public INIDatei(string Pfad_der_ini)
        {
            Pfad = Pfad_der_ini;
        }

        /// <summary>
        /// Liest den Wert eines INI-Schlüssels.
        /// </summary>
        /// <param name="Sektion">Der Name der Sektion</param>
        /// <param name="Schlüssel">Der Schlüsselname</param>
        /// <param name="Standardwert">Der Rückgabewert im Fall von Fehlern.</param>
        /// <param name="BufferSize">Die maximale Größe des zurückzugebenden Wertes</param>
        public string WertLesen(string Sektion, string Schlüssel, string Standardwert = "", int BufferSize = 1024)
        {
            string ergebnis = "";
            if (!string.IsNullOrEmpty(Pfad))
            {
                // If the file is missing, the result is "", not Standardwert.
                if (System.IO.File.Exists(Pfad))
                {
                    // The API writes into this space-filled string, so it must hold BufferSize
                    // characters before the call.
                    string puffer = Strings.Space(BufferSize);
                    // If the key is missing, the API copies Standardwert into the buffer.
                    int laenge = GetPrivateProfileString(ref Sektion, ref Schlüssel, ref Standardwert, ref puffer, BufferSize, ref Pfad);
                    // The return value counts only the copied characters, so cutting at it drops
                    // the unused padding. A 1024 buffer holding "abc" yields 3, giving "abc".
                    ergebnis = Strings.Left(puffer, laenge);
                }
            }
            return ergebnis;
        }

        /// <summary>
        /// Schreibt einen Schlüssel und einen dazugehörigen Wert in die INI-Datei
        /// </summary>
        /// <param name="Sektion">Der Name der Sektion, in der der Wert geschrieben werden soll</param>
        /// <param name="Schlüssel">Der Name des Schlüssels</param>
        /// <param name="Wert">Der Wert</param>
        public bool WertSchreiben(string Sektion, string Schlüssel, string Wert)
        {
            if (string.IsNullOrEmpty(Pfad))
            {
                return false;
            }
            // A nonzero return means success; only an empty or null path is rejected here, and the
            // API may create the file if it is absent.
            return WritePrivateProfileString(ref Sektion, ref Schlüssel, ref Wert, ref Pfad) != 0;
        }

        /// <summary>
        /// Löscht einen Schlüssel und dazugehörigen Wert aus der INI-Datei
        /// </summary>
        /// <param name="Sektion">Der Name der Sektion</param>
        /// <param name="Schlüssel">Der zu löschende Schlüssel</param>
        public bool SchlüsselLöschen(string Sektion, string Schlüssel)
        {
            if (string.IsNullOrEmpty(Pfad))
            {
                return false;
            }
            // A value of 0 makes WritePrivateProfileString remove the key instead of writing it.
            return DeletePrivateProfileKey(ref Sektion, ref Schlüssel, 0, ref Pfad) != 0;
        }

        /// <summary>
        /// Löscht die gesamte Sektion und alle Schlüssel, die dazugehören.
        /// </summary>
        /// <param name="Sektion">Der Name der Sektion</param>
        public bool SektionLöschen(string Sektion)
        {
            if (string.IsNullOrEmpty(Pfad))
            {
                return false;
            }
            return DeletePrivateProfileSection(ref Sektion, 0, 0, ref Pfad) != 0;
        }


    }
}
