/*
 * Links a record to a Task through a two-part key, TaskID plus Source, and keeps three things in
 * agreement: the Task reference, both key fields, and the Task's AssignedTasks collection.
 * Changing either key field detaches a linked Task whose matching value differs. Assigning Task
 * moves this record from the old Task's AssignedTasks to the new one's, then copies both key
 * values from the new Task.
 */
using System;
using POCO;
namespace CorpPOCO
{
    		public class AssignedTask : StateTracker
		{
            #region Primitive Properties
            private int _taskID;
            public int TaskID
            {
                get { return _taskID; }
                set
                {
                    // A key that no longer matches the linked Task drops the link first, so Task
                    // never points at a row the key does not name. The Task = null assignment runs
                    // FixupTask, which takes this record out of the old Task's AssignedTasks.
                    if (_taskID != value)
                    {
                        if (Task != null && Task.TaskID != value)
                        {
                            Task = null;
                        }
                        _taskID = value;
                    }
                }
            }

            private string _source;
            public string Source
            {
                get { return _source; }
                set
                {
                    if (_source != value)
                    {
                        if (Task != null && Task.Source != value)
                        {
                            Task = null;
                        }
                        _source = value;
                    }
                }
            }

            public string Destination { get; set; }

            public string Status { get; set; }

            public string Message { get; set; }

            #endregion

            #region Navigation Properties
            private Task _task;
            public Task Task
            {
                get { return _task; }
                set
                {
                    // Assigning the same instance again does nothing, which also stops repeat
                    // fixup when the link is already in place.
                    if (!ReferenceEquals(_task, value))
                    {
                        var previousValue = _task;
                        _task = value;
                        FixupTask(previousValue);
                    }
                }
            }
            #endregion

            #region Association Fixup
            /// <summary>
            /// Runs after _task already holds the new value, so previousValue is the only handle
            /// left on the old Task.
            /// </summary>
            private void FixupTask(Task previousValue)
            {
                if (previousValue != null && previousValue.AssignedTasks.Contains(this))
                {
                    previousValue.AssignedTasks.Remove(this);
                }

                if (Task != null)
                {
                    if (!Task.AssignedTasks.Contains(this))
                    {
                        Task.AssignedTasks.Add(this);
                    }
                    // TaskID is copied before Source. Each setter compares against this Task,
                    // which already matches, so neither setter clears the link just made.
                    if (TaskID != Task.TaskID)
                    {
                        TaskID = Task.TaskID;
                    }
                    if (Source != Task.Source)
                    {
                        Source = Task.Source;
                    }
                }
            }
            #endregion

        }
}
