// Mono's libgdiplus draws text wrongly when Graphics.PageUnit is a length (millimetres, inches...): DrawString takes the
// position as device units and drops text given a layout rectangle, on bitmaps and on printers
// alike, while shapes are drawn right. The add-ins print in millimetres, so while a workbook
// is open this patch draws such text as a path (GraphicsPath.AddString), which libgdiplus
// places and sizes as GDI+ does.
using System.Drawing;
using System.Drawing.Drawing2D;
using HarmonyLib;

namespace Microsoft.Office.Interop.Excel
{
    static class PageUnitText
    {
        static bool patched;

        public static void Install()
        {
            if (patched) return;
            patched = true;
            new Harmony("stubs.office.pageunittext").Patch(
                AccessTools.Method(typeof(Graphics), nameof(Graphics.DrawString),
                    new[] { typeof(string), typeof(Font), typeof(Brush), typeof(RectangleF), typeof(StringFormat) }),
                prefix: new HarmonyMethod(typeof(PageUnitText), nameof(DrawString)));
        }

        static bool DrawString(Graphics __instance, string s, Font font, Brush brush, RectangleF layoutRectangle, StringFormat format)
        {
            var g = __instance;
            if (g.PageUnit == GraphicsUnit.Pixel || g.PageUnit == GraphicsUnit.Display || g.PageUnit == GraphicsUnit.World || string.IsNullOrEmpty(s) || font == null || brush == null) return true;
            float unitsPerInch;
            switch (g.PageUnit)
            {
                case GraphicsUnit.Millimeter: unitsPerInch = 25.4f; break;
                case GraphicsUnit.Inch: unitsPerInch = 1; break;
                case GraphicsUnit.Point: unitsPerInch = 72; break;
                default: unitsPerInch = 300; break;
            }
            float emSize = font.SizeInPoints / 72 * unitsPerInch / g.PageScale;
            using (var path = new GraphicsPath())
            {
                if (layoutRectangle.Width == 0 && layoutRectangle.Height == 0)
                    path.AddString(s, font.FontFamily, (int)font.Style, emSize, layoutRectangle.Location, format ?? StringFormat.GenericDefault);
                else
                    path.AddString(s, font.FontFamily, (int)font.Style, emSize, layoutRectangle, format ?? StringFormat.GenericDefault);
                g.FillPath(brush, path);
            }
            return false;
        }
    }
}
