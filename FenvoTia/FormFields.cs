using System;
using System.Drawing;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// Lays out the small edit screens: a caption and its control per row, and buttons.
    /// </summary>
    internal static class FormFields
    {
        /// <summary>
        /// Puts Caption and the control on the row at y and moves y to the next row.
        /// </summary>
        public static T Add<T>(Control parent, string Caption, T c, ref int y) where T : Control
        {
            parent.Controls.Add(new Label() { Text = Caption, Location = new Point(12, y + 3), AutoSize = true });
            c.Location = new Point(170, y);
            if (c.Width < 220 && !(c is CheckBox))
                c.Width = 220;
            parent.Controls.Add(c);
            y += c.Height + 8;
            return c;
        }

        public static Button AddButton(Control parent, string Name, string Text, int x, int y, EventHandler Click)
        {
            Button b = new Button() { Name = Name, Text = Text, Location = new Point(x, y), Size = new Size(110, 28) };
            b.Click += Click;
            parent.Controls.Add(b);
            return b;
        }

        public static NumericUpDown Number(decimal Maximum, int Decimals, decimal Value)
        {
            return new NumericUpDown() { Maximum = Maximum, Minimum = 0, DecimalPlaces = Decimals, Value = Math.Min(Maximum, Math.Max(0, Value)), ThousandsSeparator = Decimals > 0 };
        }

        public static ComboBox List(object Items, object Selected)
        {
            ComboBox c = new ComboBox() { DropDownStyle = ComboBoxStyle.DropDownList };
            foreach (object o in (System.Collections.IEnumerable)Items)
                c.Items.Add(o);
            if (Selected != null)
                c.SelectedItem = Selected;
            return c;
        }
    }
}
