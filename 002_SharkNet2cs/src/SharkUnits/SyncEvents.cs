/*
 * Bundles two wait handles for a worker thread: an auto-reset event that releases one waiter per
 * new command, and a manual-reset event that stays set once exit is signalled. EventArray keeps
 * them in that order, so WaitAny returns 0 for a command and 1 for exit.
 */
using System.Threading;

namespace SharkUnits
{
   public class SyncEvents
   {
      public SyncEvents()
      {
         _newCommandEvent = new AutoResetEvent(false);
         _exitThreadEvent = new ManualResetEvent(false);
         _eventArray = new WaitHandle[2];
         _eventArray[0] = _newCommandEvent;
         _eventArray[1] = _exitThreadEvent;
      }

      public EventWaitHandle ExitThreadEvent
      {
         get { return _exitThreadEvent; }
      }

      public EventWaitHandle NewCommandEvent
      {
         get { return _newCommandEvent; }
      }

      public WaitHandle[] EventArray
      {
         get { return _eventArray; }
      }

      private EventWaitHandle _newCommandEvent;
      private EventWaitHandle _exitThreadEvent;
      private WaitHandle[] _eventArray;
   }
}
