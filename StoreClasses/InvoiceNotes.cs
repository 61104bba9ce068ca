using System;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    public class InvoiceNotes
    {
        /// <summary>
        /// Gets the five note lines stored for an invoice. Each line ends with a newline, and a
        /// null line adds nothing. For example, Line1 "A" with the rest null gives "A" followed by
        /// five newlines.
        /// </summary>
        public static string GetInvoiceNotesForInvoice(int InvoiceNumber)
        {
            try
            {
                // First throws when the invoice has no notes row, and the catch then returns an
                // empty string.
                var x = EntityUtility.getEntities().Invoice_Totals_Notes.First(z=>z.Invoice_Number==InvoiceNumber);
                return (x.Line1+ Environment.NewLine + x.Line2 + Environment.NewLine + x.Line3 + Environment.NewLine + x.Line4 + Environment.NewLine + x.Line5 + Environment.NewLine);
            }
            catch
            {
                return "";
            }
        }
    }
}
