// Stands in for Microsoft.VisualBasic.Compatibility.VB6.Support (VB6 compatibility library, not in Mono): VB6 Format,
// twips/pixels conversions at the screen's resolution, font changes, ItemData of list items, form and button helpers.
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    /// <summary>
    /// Only RightButton is defined in this stub; the library's MouseButtonConstants also has
    /// LeftButton (1) and MiddleButton (4).
    /// </summary>
    public enum MouseButtonConstants { RightButton = 2 }

    /// <summary>
    /// CtrlMask (2) of the library's ShiftConstants is missing in this stub.
    /// </summary>
    public enum ShiftConstants { ShiftMask = 1, AltMask = 4 }

    // What SetItemData puts in place of a list entry: shows the same text and carries the ItemData.
    public class ListBoxItem
    {
        public string ItemString;
        public int ItemData;

        public ListBoxItem(string ItemString, int ItemData) { this.ItemString = ItemString; this.ItemData = ItemData; }

        public override string ToString() { return ItemString; }
    }

    [StandardModule]
    public sealed class Support
    {
        private static SizeF dpi;

        private static SizeF Dpi()
        {
            if (dpi.IsEmpty)
                using (Graphics g = Graphics.FromHwnd(IntPtr.Zero)) dpi = new SizeF(g.DpiX, g.DpiY);
            return dpi;
        }

        public static double TwipsPerPixelX() { return 1440.0 / Dpi().Width; }

        public static double TwipsPerPixelY() { return 1440.0 / Dpi().Height; }

        public static double TwipsToPixelsX(double X) { return X / TwipsPerPixelX(); }

        public static double TwipsToPixelsY(double Y) { return Y / TwipsPerPixelY(); }

        public static double PixelsToTwipsX(double X) { return X * TwipsPerPixelX(); }

        public static double PixelsToTwipsY(double Y) { return Y * TwipsPerPixelY(); }

        public static Font FontChangeBold(Font CurrentFont, bool Bold)
        {
            return new Font(CurrentFont, Bold ? CurrentFont.Style | FontStyle.Bold : CurrentFont.Style & ~FontStyle.Bold);
        }

        public static Font FontChangeName(Font CurrentFont, string Name)
        {
            return new Font(Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit);
        }

        public static Font FontChangeSize(Font CurrentFont, float Size)
        {
            return new Font(CurrentFont.FontFamily, Size, CurrentFont.Style, CurrentFont.Unit);
        }

        private static System.Collections.IList Items(Control Control)
        {
            return Control is ComboBox ? (System.Collections.IList)((ComboBox)Control).Items : ((ListBox)Control).Items;
        }

        public static int GetItemData(Control Control, int Index)
        {
            ListBoxItem it = Items(Control)[Index] as ListBoxItem;
            return it == null ? 0 : it.ItemData;
        }

        public static void SetItemData(Control Control, int Index, int ItemData)
        {
            ListBoxItem it = Items(Control)[Index] as ListBoxItem;
            if (it != null) it.ItemData = ItemData;
            else Items(Control)[Index] = new ListBoxItem(GetItemString(Control, Index), ItemData);
        }

        public static string GetItemString(Control Control, int Index)
        {
            return ((ListControl)Control).GetItemText(Items(Control)[Index]);
        }

        public static void SetDefault(Button btn, bool Default)
        {
            Form f = btn.FindForm();
            if (Default) f.AcceptButton = btn;
            else if (f.AcceptButton == btn) f.AcceptButton = null;
        }

        // Modal 0 shows the form modeless, 1 as a dialog; both with OwnerForm as owner.
        public static void ShowForm(Form Form, int Modal = 0, Form OwnerForm = null)
        {
            if (Modal == 1) Form.ShowDialog(OwnerForm);
            else Form.Show(OwnerForm);
        }

        // VB6 Format: numeric strings are formatted as numbers, other text comes back as it is; date styles are read
        // the VB6 way (letters in either case, m = month except right after an hour, n = minute, h = 24-hour clock
        // unless AM/PM is given).
        public static string Format(object Expression, string Style = "", FirstDayOfWeek DayOfWeek = FirstDayOfWeek.Sunday,
            FirstWeekOfYear WeekOfYear = FirstWeekOfYear.Jan1)
        {
            // This stub ignores DayOfWeek and WeekOfYear, and it returns text that is neither a
            // number nor a date without applying Style; VB6 Format uses the first two for week
            // styles and applies string styles such as > and @.
            if (Expression is string && Information.IsNumeric(Expression)) Expression = Conversions.ToDouble(Expression);
            else if (Expression is string && Information.IsDate(Expression)) Expression = Conversions.ToDate(Expression);
            else if (Expression is string) return (string)Expression;
            if (Expression is DateTime && Style != null) Style = DateStyle(Style);
            return Strings.Format(Expression, Style);
        }

        private static string DateStyle(string Style)
        {
            string[] named = { "general date", "long date", "medium date", "short date", "long time", "medium time", "short time" };
            if (Array.IndexOf(named, Style.ToLowerInvariant()) >= 0) return Style;
            bool ampm = Style.IndexOf("AM/PM", StringComparison.OrdinalIgnoreCase) >= 0;
            StringBuilder sb = new StringBuilder();
            bool afterHour = false;
            for (int i = 0; i < Style.Length; )
            {
                char c = char.ToLowerInvariant(Style[i]);
                int n = 1;
                while (i + n < Style.Length && char.ToLowerInvariant(Style[i + n]) == c) n++;
                string run = Style.Substring(i, n);
                switch (c)
                {
                    case 'm': run = afterHour && n <= 2 ? new string('m', n) : new string('M', n); break;
                    case 'n': run = new string('m', n); break;
                    case 'h': run = new string(ampm ? 'h' : 'H', n); break;
                    case 'd': case 'y': case 's': run = new string(c, n); break;
                }
                if (c == 'a' && ampm && string.Compare(Style, i, "AM/PM", 0, 5, StringComparison.OrdinalIgnoreCase) == 0)
                { run = "tt"; n = 5; }
                if (char.IsLetter(c)) afterHour = c == 'h';
                sb.Append(run);
                i += n;
            }
            return sb.ToString();
        }
    }
}
