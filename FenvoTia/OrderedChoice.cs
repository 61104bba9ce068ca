/*
 * A user control for building an ordered selection out of a pool of entries, using two list boxes.
 * The constructor fills the chosen box first, so entries that are already chosen are left out of
 * the available box. The Add and Remove buttons move the selected entry between the boxes, and Up
 * and Down reorder the chosen box. Chosen reads the right box back in its current order.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace FenvoTia
{
    /// <summary>
    /// Picks an ordered list out of the available entries: the available list on the left, the
    /// chosen one on the right, with Add, Remove, Up and Down.
    /// </summary>
    internal class OrderedChoice : UserControl
    {
        ListBox lstAvailable = new ListBox() { Name = "lstAvailable", Location = new Point(0, 0), Size = new Size(220, 360) };
        ListBox lstChosen = new ListBox() { Name = "lstChosen", Location = new Point(350, 0), Size = new Size(220, 360) };

        public OrderedChoice(IEnumerable<object> Available, IEnumerable<object> Chosen)
        {
            // Chosen is filled first so the Contains check below can leave out entries that are
            // already chosen.
            foreach (object o in Chosen)
                lstChosen.Items.Add(o);
            foreach (object o in Available.Where(a => !lstChosen.Items.Contains(a)))
                lstAvailable.Items.Add(o);
            Controls.Add(lstAvailable);
            Controls.Add(lstChosen);
            // At x = 230 the buttons sit in the gap between the left list (0 to 220) and the right
            // list (350 to 570).
            FormFields.AddButton(this, "btnAdd", "Add >", 230, 20, (s, e) => MoveSelected(lstAvailable, lstChosen));
            FormFields.AddButton(this, "btnRemove", "< Remove", 230, 60, (s, e) => MoveSelected(lstChosen, lstAvailable));
            FormFields.AddButton(this, "btnUp", "Up", 230, 120, (s, e) => Shift(-1));
            FormFields.AddButton(this, "btnDown", "Down", 230, 160, (s, e) => Shift(1));
            Size = new Size(580, 365);
        }

        public List<object> Chosen
        {
            get { return lstChosen.Items.Cast<object>().ToList(); }
        }

        private static void MoveSelected(ListBox from, ListBox to)
        {
            object o = from.SelectedItem;
            if (o == null)
                return;
            from.Items.Remove(o);
            to.Items.Add(o);
            // Selecting the moved entry in its new box lets the user move it straight back or
            // shift it without clicking it again.
            to.SelectedItem = o;
        }

        private void Shift(int by)
        {
            int i = lstChosen.SelectedIndex;
            // This returns without change when nothing is selected or the move would leave the
            // list. For example, with 3 items at index 2 and by = 1, 3 >= 3 stops it; at index 1
            // with by = -1, the entry moves to 0.
            if (i < 0 || i + by < 0 || i + by >= lstChosen.Items.Count)
                return;
            object o = lstChosen.Items[i];
            lstChosen.Items.RemoveAt(i);
            lstChosen.Items.Insert(i + by, o);
            // The selection follows the entry so repeated Up or Down clicks keep moving the same
            // one.
            lstChosen.SelectedIndex = i + by;
        }
    }
}
