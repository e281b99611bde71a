using Shark2Interface;
using SharkNet2cs;
using SharkUnits;

namespace Shark1Interface
{
    /// <summary>
    /// SHARK-100 units (types 1 and 3): the reply to the poll "#,0,nr,,&" sets the unit's status;
    /// the connection itself is tracked by SharkUnits for every frame. Other frames (also the
    /// RS-485 handler's in-band error reports) are logged and change nothing.
    /// </summary>
    public class Shark1
    {
        private UnitConfiguration _uc;

        public Shark1(UnitConfiguration uc)
        {
            _uc = uc;
        }

        public void ProcessMessage(string msg)
        {
            int unitNr, status;
            if (msg != null && Shark2Protocol.ParseShark1(msg, out unitNr, out status) && unitNr == _uc.sharkNetNr)
            {
                _uc.status = Shark2Protocol.UnitStatus(status);
                return;
            }
            _uc.parse_errors++;
            Global.LogExceptionToFile("Shark1.ProcessMessage(): Command faulted - << " + msg, _uc.sharkNetNr);
        }
    }
}
