/*
 * Holds the fixed catalogue of downloadable items. GetDownloadFileInfo turns a ProgramType into a
 * DownloadFile with file name, HTTP source, target subfolder and display name. GetTargetDirInfo
 * turns that subfolder into a full folder under SharedFunctions.AssemblyDirectory. Program.Main
 * calls GetDownloadFileInfo once at startup, with the parsed argument or with LANRAVEX_UPDATE.
 * Each call returns a new object, so the caller may change it freely.
 */
using Selnonor.Lanravex.Security;

namespace JalvaTec
{
    public class DownloadFileAssets
    {
        public static DownloadFile GetDownloadFileInfo(ProgramType pt)
        {
            DownloadFile tdf;

            // Each case builds a fresh DownloadFile and then sets program_name, because the
            // constructor leaves it unset.
            switch (pt)
            {
                case ProgramType.LANRAVEX:
                    tdf = new DownloadFile(pt, "aolsetup.zip", "http://updates.example/prg/lanravex/aolsetup.zip", "");
                    tdf.program_name = "Selnonor Mesleki Açık Öğretim Yüzyüze Öğrenci İşleri Programı";
                    break;

                case ProgramType.LANRAVEX_UPDATE:
                    tdf = new DownloadFile(pt, "LANRAVEX.rar", "http://updates.example/prg/lanravex/LANRAVEX.rar", "");
                    tdf.program_name = "Selnonor Mesleki Açık Öğretim Yüzyüze Öğrenci İşleri Programı Güncelleme Dosyası";
                    break;

                case ProgramType.LANRAVEX_OGRT:
                    tdf = new DownloadFile(pt, "ogretmen.rar", "http://updates.example/prg/lanravex//ogretmen.rar", @"\Kaynak");
                    tdf.program_name = "Selnonor Mesleki Açık Öğretim Yüzyüze Öğrenci İşleri - Öğretmen Disket Programı";
                    break;

                case ProgramType.DDP:
                    tdf = new DownloadFile(pt, "SelnonorDDP.rar", "http://updates.example/prg/lanravex/SelnonorDDP.rar", "");
                    tdf.program_name = "Selnonor Ders Dağıtım Programı (Braderen AÖL için)";
                    break;

                case ProgramType.SMS:
                    tdf = new DownloadFile(pt, "sms.rar", "http://updates.example/prg/lanravex/sms.rar", "");
                    tdf.program_name = "Selnonor Toplu SMS Programı (Selnonor AÖL İçin)";
                    break;

                // SENASYS and HAVUZ fetch the same archive from the same URL and differ only in
                // the target subfolder, Admin versus Kaynak.
                case ProgramType.SENASYS:
                    tdf = new DownloadFile(pt, "SelnonorSistem.rar", "http://updates.example/prg/SelnonorSistem.rar", @"\Admin");
                    tdf.program_name = "Selnonor Sistem Dosyaları";
                    break;

                case ProgramType.HAVUZ:
                    tdf = new DownloadFile(pt, "SelnonorSistem.rar", "http://updates.example/prg/SelnonorSistem.rar", @"\Kaynak");
                    tdf.program_name = "Maol Ders Havuzu";
                    break;

                case ProgramType.ALPMX:
                    tdf = new DownloadFile(pt, "Alpemix.exe", "http://updates.example/prg/diger/Alpemix.exe", "");
                    tdf.program_name = "Alpemix Uzak Destek Programı";
                    break;

                case ProgramType.AMMYY:
                    tdf = new DownloadFile(pt, "AA_v3.exe", "http://updates.example/prg/AA_v3.exe", "");
                    tdf.program_name = "Ammyy Admin Uzak Destek Programı";
                    break;

                case ProgramType.ANYDESK:
                    tdf = new DownloadFile(pt, "AnyDesk.exe", "http://updates.example/prg/AnyDesk.exe", "");
                    tdf.program_name = "Any Desk Uzak Destek Programı";
                    break;

                // Any value without its own case lands here, including numbers that Enum.Parse in
                // Main accepts, such as "99". The result is typed LANRAVEX_UPDATE rather than pt,
                // and it has an empty display name.
                default:
                    tdf = new DownloadFile(ProgramType.LANRAVEX_UPDATE, "lanravex.rar", "http://updates.example/prg/lanravex/lanravex.rar", "");
                    tdf.program_name = "";
                    break;
            }

            return tdf;
        }

        /// <summary>
        /// Uses plain string concatenation, not Path.Combine, so the leading backslash in
        /// download_to supplies the separator: with download_to "\Kaynak" and an application
        /// directory of C:\App, the result is C:\App\Kaynak. A null df throws
        /// NullReferenceException.
        /// </summary>
        public static string GetTargetDirInfo(DownloadFile df)
        {
            return string.IsNullOrEmpty(df.download_to) ? SharedFunctions.AssemblyDirectory : SharedFunctions.AssemblyDirectory + df.download_to;
        }
    }


}
