/*
 * Holds one to-do entry for an employee. Done and CompleteDate are separate fields, and nothing
 * here keeps them in step.
 */
using System;

namespace StoreClasses.Models
{
    public partial class ToDo
    {
        public int ToDoID { get; set; }
        public string EmployeeID { get; set; }
        public Nullable<System.DateTime> CompleteDate { get; set; }
        public string ToDo1 { get; set; }
        public bool Done { get; set; }
    }
}
