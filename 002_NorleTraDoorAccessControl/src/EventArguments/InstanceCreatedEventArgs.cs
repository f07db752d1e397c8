/*
 * Holds the outcome of creating a door control instance: success flag and exception text.
 */
using System;

namespace NorleTra.DoorAccessControl.EventArguments
{
    #region InstanceCreatedEventArgs
    public class InstanceCreatedEventArgs
    {
        public Boolean Success { get; set; }
        public String Exception { get; set; }
    }
    #endregion
}
