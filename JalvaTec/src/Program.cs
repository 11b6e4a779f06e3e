/*
 * Entry point. It picks the item to fetch from a single command-line argument, defaulting to
 * LANRAVEX_UPDATE, and keeps it in the static PROGRAM_TO_DOWNLOAD. It then loads an embedded DLL
 * and hooks AssemblyResolve so that requests for that DLL are answered from the loaded copy.
 * Finally it runs frmGuncelle on the UI thread.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Selnonor.Lanravex.Security;
using System.Reflection;
using System.Text;

namespace JalvaTec
{
    static class Program
    {

        public static DownloadFile PROGRAM_TO_DOWNLOAD = null;
        public static bool DOWNLOAD_WITHOUT_CONFIRM = false;

        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            ProgramType downType;
            // Only exactly one argument selects an item; no arguments or several fall back to
            // LANRAVEX_UPDATE without a message.
            if (args.Length == 1) 
            {
                try
                {
                    // This Enum.Parse overload is case-sensitive and throws ArgumentException for
                    // an unknown name such as "lanravex", which shows the usage list and exits
                    // with code 0. A numeric string like "99" parses without error and gets the
                    // default entry.
                    downType = (ProgramType)Enum.Parse(typeof(ProgramType), args[0]);
                    PROGRAM_TO_DOWNLOAD = DownloadFileAssets.GetDownloadFileInfo(downType);
                }
                catch (ArgumentException)
                {
                    StringBuilder msg = new StringBuilder();
                    msg.Append("Parametre Hatası :");
                    msg.Append(Environment.NewLine);
                    msg.Append("      Parametreler:");
                    msg.Append(Environment.NewLine);
                    msg.Append("           LANRAVEX : Selnonor Mesleki Açık Öğretim Yüzyüze Öğrenci İşleri Programı");
                    msg.Append(Environment.NewLine);
                    msg.Append("           LANRAVEX_UPDATE : Selnonor Mesleki Açık Öğretim Yüzyüze Öğrenci İşleri Programı GÜNCELLME Dosyası");
                    msg.Append(Environment.NewLine);
                    msg.Append("           LANRAVEX_OGRT : Selnonor Mesleki Açık Öğretim Yüzyüze Öğrenci İşleri - Öğretmen Disket Programı");
                    msg.Append(Environment.NewLine);
                    msg.Append("           SMS : Selnonor Toplu SMS Programı");
                    msg.Append(Environment.NewLine);
                    msg.Append("           DDP : Selnonor Ders Dağıtım Programı (Braderen AÖL için)");
                    msg.Append(Environment.NewLine);
                    msg.Append("           HAVUZ : Ders Havuzu");
                    msg.Append(Environment.NewLine);
                    msg.Append("           SENASYS : Selnonor Sistem Dosyaları");
                    msg.Append(Environment.NewLine);
                    msg.Append("           ALPMX : Alpemix");
                    msg.Append(Environment.NewLine);
                    msg.Append("           AMMYY : Ammyy Admin");
                    msg.Append(Environment.NewLine);
                    msg.Append("           ANYDESK : Any Desk");
                    msg.Append(Environment.NewLine);

                    MessageBox.Show(msg.ToString(), "Parametre Hatası", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    Environment.Exit(0);
                }
            }
            else
            {
                PROGRAM_TO_DOWNLOAD = DownloadFileAssets.GetDownloadFileInfo(ProgramType.LANRAVEX_UPDATE);
            }

            // Load must run before the handler is hooked and before anything needs that assembly,
            // because the handler only answers names that Load has already stored and returns null
            // otherwise.
            string resourceName = "JalvaTec.lib.Selnonor.Lanravex.Security.dll";
            EmbeddedAssembly.Load(resourceName, "Selnonor.Lanravex.Security.dll");
            AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(CurrentDomain_AssemblyResolve);

            // Both calls must come before any window is created; SetCompatibleTextRenderingDefault
            // throws once a window exists.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmGuncelle());
        }

        private static Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            // args.Name is the full display name, which is matched against the Assembly.FullName
            // keys that Load stored.
            return EmbeddedAssembly.Get(args.Name);
        }

    }
}
