/*
 * Shares one serial port and one writer thread among several units on an RS-485 bus, counting how
 * many have opened it. Units queue text through RS485WriteData into a fixed ring of paired unit
 * and message slots. The writer thread sends the head message with DTR raised, then waits before
 * advancing. The DataReceived handler passes any reply to the head unit, or to the unit last
 * served when the ring is empty. Every Open is matched by a Close, and errors reach units in-band
 * as "#,...&" strings.
 */
using System;
using System.IO.Ports;
using System.Threading;
using SharkNet2cs;

namespace SharkUnits
{
    public class RS485Handler
    {
        /// <summary>
        /// Ring capacity; one slot always stays empty so a full ring differs from an empty one,
        /// leaving room for at most 63 waiting messages.
        /// </summary>
        private const int MAX_UNITS = 64;
        public SyncEvents _syncEvents = new SyncEvents();
        private volatile Thread _writerThread = null;

        private volatile object queueLock = new object();
        private volatile SerialPort _comPort = null;
        private volatile int numConnected;
        /// <summary>
        /// True only while the writer drives the bus, so the receive handler discards what it hears
        /// then as echo.
        /// </summary>
        private volatile bool _ignoreEcho = false;
        /// <summary>
        /// Parallel to q_msgs: slot i holds a message and the unit that queued it, which also gets
        /// the reply. q_start is the next message to send, q_end the next free slot, and equal
        /// values mean empty.
        /// </summary>
        private volatile SharkUnits[] q_units = new SharkUnits[MAX_UNITS];
        private volatile string[] q_msgs = new string[MAX_UNITS];
        private volatile int q_start = 0;
        private volatile int q_end = 0;

        public RS485Handler()
        {
            q_start = q_end = 0;
            numConnected = 0;
        }

        /// <summary>
        /// Only the first caller creates, configures and opens the port and gets its open state
        /// back; later callers raise the count, get false, and their configuration is ignored. A
        /// failure is logged under the unit's network number and rethrown, leaving the count
        /// unchanged.
        /// </summary>
        public bool Open(UnitConfiguration unitConfig)
        {
            bool ret = false;

            try
            {
                lock (this)
                {
                    if (numConnected == 0)
                    {
                        _comPort = new SerialPort();
                        _comPort.DataReceived += new SerialDataReceivedEventHandler(RS485DataReceived);
                        if (_comPort.IsOpen)
                        {
                            _comPort.Close();
                            Thread.Sleep(500);
                        }

                        // Stops any writer left from an earlier session so two threads never drain
                        // the same ring.
                        if (_writerThread != null && _writerThread.IsAlive)
                        {
                            _syncEvents.ExitThreadEvent.Set();   // signal the thread to terminate
                            _writerThread.Join();
                            _writerThread = null;
                            _syncEvents.ExitThreadEvent.Reset();
                        }

                        // The thread starts before the port opens; until IsOpen is true its loop
                        // only waits.
                        _writerThread = new Thread(RS485ThreadRun);
                        _writerThread.IsBackground = true;
                        _writerThread.Start();
                        // A comPort of 3 gives "COM3".
                        string portname = string.Format("COM{0}", unitConfig.comPort);
                        _comPort.BaudRate = unitConfig.baudRate;
                        _comPort.DataBits = 8;
                        _comPort.StopBits = StopBits.One;
                        _comPort.Parity = Parity.None;
                        _comPort.PortName = portname;
                        _comPort.WriteTimeout = 5000;
                        _comPort.ReadTimeout = 5000;
                        _comPort.Encoding = System.Text.Encoding.Default;
                        _comPort.Open();
                        // Drops anything queued before the port was open.
                        q_start = q_end = 0;
                        ret = _comPort.IsOpen;
                    }

                    numConnected++;

                }
            }
            catch (Exception e1)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(e1), unitConfig.sharkNetNr);
                throw;
            }

            return ret;
        }

        /// <summary>
        /// Each call undoes one Open; the last signals the writer to exit, waits for it, then
        /// closes and disposes the port. With no opener left the call does nothing.
        /// </summary>
        public void Close()
        {
            try
            {
                if (numConnected > 0)
                {
                    lock (this)
                    {
                        if (--numConnected == 0)
                        {
                            if (_writerThread.IsAlive)
                            {
                                _syncEvents.ExitThreadEvent.Set();   // signal the thread to terminate
                                _writerThread.Join();
                                _writerThread = null;
                                _syncEvents.ExitThreadEvent.Reset();
                            }
                            if (numConnected == 0 && _comPort.IsOpen)
                            {
                                _comPort.Close();
                                _comPort.Dispose();
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(e));
                throw;
            }
        }

// receiver unit
        private void RS485DataReceived(object sender, SerialDataReceivedEventArgs e)
        {
            // Runs on the port's event thread. Replies go to the head slot because the writer
            // advances q_start only after its 240 ms wait, so during that wait the head is still
            // the sender.
            try
            {
                string recvd = _comPort.ReadExisting();
                if (!_ignoreEcho)
                {
                    if (q_start == q_end)
                    {
                        // Previous slot, wrapping: q_start 0 gives slot 63, q_start 5 gives slot
                        // 4.
                        int wPrev = q_start > 0 ? q_start - 1 : MAX_UNITS-1;
                        if (q_units[wPrev] != null)
                            q_units[wPrev].comRecvDataProcess(recvd);
                    }
                    else
                    {
                        q_units[q_start].comRecvDataProcess(recvd);
                    }
                }
            }
            catch (Exception e1)
            {
                // Not rethrown; the head unit, if any, gets the error as a
                // "#,RS485DataReceived(),...&" string.
                if (q_start != q_end)
                {
                    q_units[q_start].comRecvDataProcess(string.Format("#,RS485DataReceived(),{0},,&", e1.Message));
                }
                Global.LogExceptionToFile(Global.GetExceptionString(e1));
            }
        }

        /// <summary>
        /// Callable from any unit's thread; queueLock keeps slot writes and index moves in step
        /// with the writer. Returns true once queued.
        /// </summary>
        public bool RS485WriteData(string msg, SharkUnits senderUnit)
        {
            bool ret;
            try
            {
                lock (queueLock)
                {
                    // A full ring takes no more messages and returns false: q_end must not reach
                    // q_start, which is the same state as an empty queue.
                    if ((q_end + 1) % MAX_UNITS == q_start)
                        return false;
                    q_units[q_end] = senderUnit;
                    q_msgs[q_end++] = msg;
                    // After slot 63 the next message goes to slot 0.
                    if (q_end >= MAX_UNITS)
                        q_end = 0;
                }
                ret = true;

            }
            catch (Exception e1)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(e1));
                throw;
            }

            return ret;
        }
        /// <summary>
        /// Polls every 5 ms; the loop goes on while handle 0 fires or the wait times out, and ends
        /// when any other handle in EventArray is signaled.
        /// </summary>
        public void RS485ThreadRun()
        {
            int timeout = 5;
             try
            {
                int evt;
                do
                {
                    evt = WaitHandle.WaitAny(_syncEvents.EventArray, timeout, false);
                    if (numConnected > 0 && _comPort.IsOpen && q_start != q_end)
                    {
                        lock (queueLock)
                        {
                            // Holding queueLock keeps the ring fixed during the send; DTR stays
                            // high for the write and the 10 ms after it.
                            _ignoreEcho = true;
                            _comPort.DtrEnable = true;
                            try
                            {
                                _comPort.Write(q_msgs[q_start]);
                            }
                            catch (Exception e1)
                            {
                                // A failed write drops only this message: its unit hears of it
                                // in-band and the writer goes on with the queue.
                                q_units[q_start].comRecvDataProcess(string.Format("#,RS485ThreadRun(),{0},{1},{2}&", e1.Message, e1.Source , e1.InnerException?.Message));
                                Global.LogExceptionToFile(Global.GetExceptionString(e1));
                            }
                            Thread.Sleep(10);// needs 254 bytes at 115,200 baud ~22 ms - start msg - dtr on for ~ 10 ms - transfer ~25 - wait for recvd msg
                            _comPort.DtrEnable = false;
                            _ignoreEcho = false;
                        }
                        // Outside the lock, this pause is the head unit's reply window while
                        // others can still queue, so each message holds the bus for at least 250
                        // ms.
                        Thread.Sleep(240);
                        lock (queueLock)
                        {
                            // Freeing the slot leaves its unit in q_units, so a reply after the
                            // ring empties still finds it.
                            if (++q_start == MAX_UNITS)
                                q_start = 0;
                        }
                    }
                }
                while (evt == 0 || evt == WaitHandle.WaitTimeout);

            }
            catch (Exception e1)
            {
                // Any exception outside the write itself ends the writer thread; the head unit is
                // told in-band first.
                q_units[q_start].comRecvDataProcess(string.Format("#,RS485ThreadRun(),{0},{1},{2}&", e1.Message, e1.Source , e1.InnerException?.Message));
                Global.LogExceptionToFile(Global.GetExceptionString(e1));
            }
        }
    }
}
