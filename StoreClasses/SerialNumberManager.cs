/*
 * Declares an empty class with no members, state or behavior.
 */
using System.Data.Entity;
using StoreClasses.Models;

namespace StoreClasses
{
    public class SerialNumberManager
    {
    }
}
