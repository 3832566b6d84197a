// Mono's libgdiplus frees an image's pixels twice when Image.RotateFlip turns an image that has
// already been drawn, and the process aborts; the add-ins rotate the background picture they
// show. While a workbook is open this patch turns a fresh copy of the picture instead and gives
// the picture the copy's pixels.
using System.Drawing;
using System.Reflection;
using HarmonyLib;

namespace Microsoft.Office.Interop.Excel
{
    static class ImageRotation
    {
        static readonly FieldInfo native = typeof(Image).GetField("nativeObject", BindingFlags.NonPublic | BindingFlags.Instance);
        static bool patched, inside;

        public static void Install()
        {
            if (patched || native == null) return;
            patched = true;
            new Harmony("stubs.office.imagerotation").Patch(
                AccessTools.Method(typeof(Image), nameof(Image.RotateFlip)),
                prefix: new HarmonyMethod(typeof(ImageRotation), nameof(RotateFlip)));
        }

        static bool RotateFlip(Image __instance, RotateFlipType rotateFlipType)
        {
            if (inside) return true;
            inside = true;
            try
            {
                var turned = new Bitmap(__instance);
                turned.SetResolution(__instance.HorizontalResolution, __instance.VerticalResolution);
                turned.RotateFlip(rotateFlipType);
                var old = native.GetValue(__instance);
                native.SetValue(__instance, native.GetValue(turned));
                native.SetValue(turned, old);
                turned.Dispose();
            }
            finally
            {
                inside = false;
            }
            return false;
        }
    }
}
