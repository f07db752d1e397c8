/*
 * Wraps a Paxton Net2 event view as event arguments, exposed through the public myEvent field.
 */
using System;
using Paxton.Net2.OemClientLibrary;

namespace NorleTra.DoorAccessControl
{
    public class DoorEventArgs : EventArgs
    {
        public IEventView myEvent;

        public DoorEventArgs(IEventView passedEvent)
        {
            myEvent = passedEvent;
        }
    }
}
