/*
 * Enumerates two appointment kinds, Employee and Resource, numbered 0 and 1 by default.
 */
using System.ComponentModel.DataAnnotations;

namespace StoreClasses
{
    public enum AppointmentTypes { Employee, Resource };
}
