/*
 * Polls every 100 ms for new metal signals, buffers them, and triggers alert e-mails either after
 * a set number of minutes or after a set number of signals. Each tick takes the lock, appends the
 * coordinator's latest signals to MetalSignalList, checks the time trigger and then the count
 * trigger, and on a match starts a MetalAlertEmailPushService asynchronously and saves the
 * last-mail time in the application settings. When the mail service setting is off, the buffer is
 * emptied and the timer stops until Refresh enables it again.
 */
using System;
using System.Collections.Generic;
using System.Timers;

namespace SharkNet2cs.EmailPushService
{
    public class BasisEmailPushServiceControl
    {
        //---------------------------------------------------------------------
        public struct MetalSignal
        {
            public int UnitNr;
            public int ID;
            public DateTime MetalDateTime;
            public MetalSignal(int UnitNr, int ID, DateTime MetalDateTime)
            {
                this.UnitNr = UnitNr;
                this.ID = ID;
                this.MetalDateTime = MetalDateTime;
            }
        }
        //---------------------------------------------------------------------
        protected readonly Object _Lock = new Object();

        protected Form1 _refForm1;
        protected Timer _Timer;
        protected List<MetalSignal> MetalSignalList;

        //---------------------------------------------------------------------
        public BasisEmailPushServiceControl(Form1 form1)
        {
            this._refForm1 = form1;
            MetalSignalList = new List<MetalSignal>();
            // Starting the window here means the first time-triggered mail comes a full interval
            // after startup, whatever value was saved before.
            Properties.Settings.Default.MailParamLastMailMetalDateTime = DateTime.Now;

            this._Timer = new Timer(100);
            this._Timer.Elapsed += _Timer_Elapsed;
            this._Timer.Start();
        }
        //---------------------------------------------------------------------
        public virtual void Refresh()
        {
            // Only turns the timer on; turning it off happens inside a tick once the service
            // setting is false.
            if (Properties.Settings.Default.MailParamMailServiceActiv) 
            { 
                this._Timer.Enabled = true; 
            }
        }

        //---------------------------------------------------------------------
        protected virtual void _Timer_Elapsed(Object sender, ElapsedEventArgs e)
        {
            try
            {
                lock (_Lock)
                {
                    if (Properties.Settings.Default.MailParamMailServiceActiv)
                    {
                        DateTime CurrentDateTime = DateTime.Now;
                        var NewSignalList = _refForm1._coordinator.GetMetalSignalList();
                        // New signals are appended in the order returned; both triggers treat
                        // index 0 as the oldest buffered signal.
                        MetalSignalList.AddRange(NewSignalList);

                        int NewListMetalCount = MetalSignalList.Count;

                        BasisEmailPushService emailPushService;
                        // The time trigger is checked first, so when both triggers are due on one
                        // tick only the time mail goes out. Example: SendPerMinutes 10 and last
                        // mail at 12:00; a tick at 12:10 sends a mail spanning the first buffered
                        // signal's time, or 12:10 if the buffer is empty, to 12:10.
                        if (Properties.Settings.Default.MailParamSendPerMinutesActiv || Properties.Settings.Default.MailParamSendPerMetalCountActiv)
                        {
                            // TimerSicherung 
                            if (Properties.Settings.Default.MailParamLastMailMetalDateTime.AddMinutes(Properties.Settings.Default.MailParamSendPerMinutes) <= CurrentDateTime
                                && Properties.Settings.Default.MailParamSendPerMinutesActiv)
                            {
                                if (Properties.Settings.Default.MailParamSendPerMinutes > 0)
                                {
                                    DateTime StartDateTime = CurrentDateTime;
                                    if (MetalSignalList.Count > 0) StartDateTime = MetalSignalList[0].MetalDateTime;

                                    Properties.Settings.Default.MailParamLastMailMetalDateTime = CurrentDateTime;
                                    // Signals dated up to now fall inside this mail's window and
                                    // are dropped; a mail is sent even when none were buffered.
                                    MetalSignalList.RemoveAll(x => x.MetalDateTime <= CurrentDateTime);

                                    emailPushService = new MetalAlertEmailPushService(_refForm1)
                                    {
                                        StartTime = StartDateTime,
                                        EndTime = CurrentDateTime
                                    };
                                    emailPushService.SendAsyncMail();
                                    Properties.Settings.Default.Save();
                                }

                            }
                            // CountSicherung
                            else if (NewListMetalCount >= Properties.Settings.Default.MailParamSendPerMetalCount
                                     && Properties.Settings.Default.MailParamSendPerMetalCountActiv
                                     && Properties.Settings.Default.MailParamSendPerMetalCount > 0)
                            {
                                // Example: SendPerMetalCount 5 with 7 buffered signals reports the
                                // IDs of signals 0 and 4, ends the window at signal 4's time,
                                // removes the first five and keeps two for later ticks.
                                int StartMetalID = MetalSignalList[0].ID;
                                int EndMetalID = MetalSignalList[Properties.Settings.Default.MailParamSendPerMetalCount - 1].ID;
                                CurrentDateTime = MetalSignalList[Properties.Settings.Default.MailParamSendPerMetalCount - 1].MetalDateTime;

                                if (MetalSignalList.Count >= Properties.Settings.Default.MailParamSendPerMetalCount)
                                    MetalSignalList.RemoveRange(0, Properties.Settings.Default.MailParamSendPerMetalCount);

                                emailPushService = new MetalAlertEmailPushService(_refForm1)
                                {
                                    StartTime = Properties.Settings.Default.MailParamLastMailMetalDateTime,
                                    EndTime = CurrentDateTime,
                                    StartMetalID = StartMetalID,
                                    EndMetalID = EndMetalID
                                };
                                emailPushService.SendAsyncMail();
                                // The last reported signal's time becomes the start of the next
                                // count-triggered window.
                                Properties.Settings.Default.MailParamLastMailMetalDateTime = CurrentDateTime;
                                Properties.Settings.Default.Save();
                            }
                        }
                        else if (!Properties.Settings.Default.MailParamSendPerMinutesActiv &&
                                 !Properties.Settings.Default.MailParamSendPerMetalCountActiv &&
                                 MetalSignalList.Count > 0)
                        {
                            // With neither trigger enabled the buffer is discarded instead of
                            // growing; the coordinator is queried once more and its result
                            // ignored.
                            _refForm1._coordinator.GetMetalSignalList();
                            MetalSignalList.Clear();
                        }
                    }
                    else
                    {
                        if (MetalSignalList.Count > 0)
                        {
                            _refForm1._coordinator.GetMetalSignalList();
                            MetalSignalList.Clear();
                        }
                        // Stops polling until Refresh sees the service setting on again.
                        this._Timer.Enabled = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message is logged and the timer keeps running, so the next tick tries
                // again 100 ms later.
                Form1.LogMessageToFile("BasisEmalPushServiceControl._Timer_Elapsed(): " + ex.Message);
            }

        }
    }
}
