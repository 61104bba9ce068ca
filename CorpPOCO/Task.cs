/*
 * Represents a task with Type, Object, ObjectID and Date values and a collection of AssignedTask
 * rows. TaskID and Source are both copied down to every AssignedTask whenever either changes. The
 * collection handler points added rows at this task and clears the link on removed rows that still
 * refer to it.
 */
using System;
using POCO;
using System.Collections.Specialized;

namespace CorpPOCO
{
    public class Task : StateTracker
    {
    
        #region Fields
    
        private int _taskID;
        private string _source;
    
        private FixupCollection<AssignedTask> _assignedTasks;
        #endregion
    
        #region FK
		
		/// <summary>
		/// The field is assigned before the loop, so each AssignedTask receives the new value.
		/// Reading AssignedTasks creates an empty collection if none exists, so the loop then does
		/// nothing.
		/// </summary>
		public int TaskID
		{
			get { return _taskID; }
			set
			{
				if (_taskID != value)
				{																				
					_taskID = value;
					foreach (AssignedTask item in AssignedTasks)
					{
					    item.TaskID = value;
					}
				}
			}
		}
		
		/// <summary>
		/// Source is kept in step with the AssignedTask rows the same way TaskID is, so each row
		/// carries both values.
		/// </summary>
		public string Source
		{
			get { return _source; }
			set
			{
				if (_source != value)
				{																				
					_source = value;
					foreach (AssignedTask item in AssignedTasks)
					{
					    item.Source = value;
					}
				}
			}
		}
		#endregion
		
		#region Properties
    
		public string Type { get; set; }
		public string Object { get; set; }
		public string ObjectID { get; set; }
		public DateTime Date { get; set; }
		public FixupCollection<AssignedTask> AssignedTasks
		{
			get
			{
				if (_assignedTasks == null)
				{
					_assignedTasks = new FixupCollection<AssignedTask>();
					_assignedTasks.CollectionChanged += FixupAssignedTasks;
				}
				return _assignedTasks;
			}
			set
			{
				if (!ReferenceEquals(_assignedTasks, value))
				{
					if (_assignedTasks != null)
					{
						_assignedTasks.CollectionChanged -= FixupAssignedTasks;
					}
					_assignedTasks = value;
					if (_assignedTasks != null)
					{
						_assignedTasks.CollectionChanged += FixupAssignedTasks;
					}
				}
			}
		}

		#endregion

		#region Association Fixup
		/// <summary>
		/// Removed rows are unlinked only if their Task still refers to this instance, so a row
		/// already moved to another task keeps its new link.
		/// </summary>
		private void FixupAssignedTasks(object sender, NotifyCollectionChangedEventArgs e)
		{
		    if (e.NewItems != null)
			{
			    foreach (AssignedTask item in e.NewItems)
				{
			        item.Task = this;
			    }
			}
		    if (e.OldItems != null)
		    {
		        foreach (AssignedTask item in e.OldItems)
				{
		            if (ReferenceEquals(item.Task, this))
		            {
		                item.Task = null;
		            }
		        }
		    }
		}

		#endregion
    }
}
