// Mono's Process.Start hands a web address to the desktop through xdg-open but never starts it,
// and throws Win32Exception; the add-ins open their web pages this way. While a workbook is open
// this patch starts xdg-open (Debian's xdg-utils) itself with the address, without waiting for
// it; anything else goes on to Mono's own Process.Start.
using System.Diagnostics;
using HarmonyLib;

namespace Microsoft.Office.Interop.Excel
{
    static class WebAddress
    {
        static bool patched;

        public static void Install()
        {
            if (patched) return;
            patched = true;
            new Harmony("stubs.office.webaddress").Patch(
                AccessTools.Method(typeof(Process), nameof(Process.Start), new[] { typeof(string) }),
                prefix: new HarmonyMethod(typeof(WebAddress), nameof(Start)));
        }

        static bool Start(string fileName, ref Process __result)
        {
            if (!fileName.StartsWith("http://") && !fileName.StartsWith("https://")) return true;
            __result = Process.Start(new ProcessStartInfo("xdg-open", "\"" + fileName + "\"") { UseShellExecute = false });
            return false;
        }
    }
}
