// Mono's Windows Forms clipboard carries text only: Clipboard.SetImage succeeds but GetImage
// then returns null. Excel's Shape.Copy puts a picture on the clipboard for the add-ins to read,
// so this stand-in keeps the picture last copied and patches Clipboard.GetImage (with Harmony)
// to return it, until the clipboard is set or cleared again.
using System.Drawing;
using System.Windows.Forms;
using HarmonyLib;

namespace Microsoft.Office.Interop.Excel
{
    static class PictureClipboard
    {
        static Image picture;
        static bool patched;

        public static void Copy(Image image)
        {
            if (!patched)
            {
                var harmony = new Harmony("stubs.office.clipboard");
                harmony.Patch(AccessTools.Method(typeof(Clipboard), nameof(Clipboard.GetImage)),
                    prefix: new HarmonyMethod(typeof(PictureClipboard), nameof(GetImage)));
                harmony.Patch(AccessTools.Method(typeof(Clipboard), nameof(Clipboard.SetDataObject), new[] { typeof(object), typeof(bool), typeof(int), typeof(int) }),
                    postfix: new HarmonyMethod(typeof(PictureClipboard), nameof(Forget)));
                harmony.Patch(AccessTools.Method(typeof(Clipboard), nameof(Clipboard.Clear)),
                    postfix: new HarmonyMethod(typeof(PictureClipboard), nameof(Forget)));
                patched = true;
            }
            Clipboard.SetImage(image);
            picture = (Image)image.Clone();
        }

        static bool GetImage(ref Image __result)
        {
            if (picture == null) return true;
            __result = (Image)picture.Clone();
            return false;
        }

        static void Forget() => picture = null;
    }
}
