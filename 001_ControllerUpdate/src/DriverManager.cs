using System;
using System.IO;

namespace ControllerUpdate
{
    /// <summary>
    /// The bundled drivers stand in ApplicationDir\Drivers\&lt;Name&gt;\ as &lt;Name&gt;.inf and
    /// &lt;Name&gt;.sys; the installed copy is &lt;Name&gt;.sys in the system's drivers folder.
    /// </summary>
    public static class DriverManager
    {
        const int ERROR_REVISION_MISMATCH = 1306;

        static string BundledFile(string name, string extension)
        {
            return Path.Combine(Common.ApplicationDir, "Drivers", name, name + extension);
        }

        /// <summary>
        /// A driver needs updating when its bundled .sys exists and differs from the installed copy.
        /// </summary>
        static bool NeedsUpdate(string name)
        {
            string installed = Path.Combine(Environment.SystemDirectory, "drivers", name + ".sys");
            return File.Exists(BundledFile(name, ".sys")) && !FileManager.CompareFile(BundledFile(name, ".sys"), installed, true);
        }

        static void Install(string name)
        {
            OSManager.CommandExecute(string.Format("pnputil -i -a \"{0}\"", BundledFile(name, ".inf")));
        }

        public static bool CheckDriverUpdate()
        {
            return NeedsUpdate("Camera") || NeedsUpdate("EcatDio");
        }

        public static bool CheckPROFINETDriver()
        {
            return NeedsUpdate("PROFINET");
        }

        /// <summary>
        /// ERROR_SUCCESS when the TPM driver is current or not bundled.
        /// </summary>
        public static int CheckTPMDriver()
        {
            return NeedsUpdate("TPM") ? ERROR_REVISION_MISMATCH : (int)OSManager.ERROR_SUCCESS;
        }

        public static void UpdateDrivers()
        {
            foreach (string name in new[] { "Camera", "EcatDio", "PROFINET" })
            {
                if (NeedsUpdate(name))
                {
                    Install(name);
                }
            }
        }

        public static void UpdateTPMDriver()
        {
            Install("TPM");
        }
    }
}
