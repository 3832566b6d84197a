// Mono's PrintPreviewControl gives the document its own preview print controller and never
// gives the old one back, so after a preview PrintDocument.Print draws into the preview again
// and nothing reaches the printer. While a workbook is open this patch restores the document's
// controller after each preview, as .NET's control does.
using System.Drawing.Printing;
using System.Windows.Forms;
using HarmonyLib;

namespace Microsoft.Office.Interop.Excel
{
    static class PreviewController
    {
        static bool patched;

        public static void Install()
        {
            if (patched) return;
            patched = true;
            new Harmony("stubs.office.previewcontroller").Patch(
                AccessTools.Method(typeof(PrintPreviewControl), "GeneratePreview"),
                prefix: new HarmonyMethod(typeof(PreviewController), nameof(Keep)),
                postfix: new HarmonyMethod(typeof(PreviewController), nameof(Restore)));
        }

        static void Keep(PrintPreviewControl __instance, out PrintController __state)
            => __state = __instance.Document?.PrintController;

        static void Restore(PrintPreviewControl __instance, PrintController __state)
        {
            if (__instance.Document != null) __instance.Document.PrintController = __state;
        }
    }
}
