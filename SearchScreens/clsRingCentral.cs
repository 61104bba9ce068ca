/*
 * Declares an empty internal class that has no fields or methods.
 */
using System.Windows.Forms;
using Clients;

namespace SearchScreens
{
    class clsRingCentral
    {
    }
}
