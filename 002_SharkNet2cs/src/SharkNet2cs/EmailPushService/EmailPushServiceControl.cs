/*
 * Batches metal signals pulled from the coordinator on each timer tick and sends them as
 * metal-alert emails, under a time-window rule or a signal-count rule chosen by persisted
 * settings. The tick handler appends new signals to the inherited MetalSignalList and decides
 * whether a mail is due. When one is, it builds a per-unit caption, removes the reported signals
 * and saves the last-mail time through Default.Save(). SendMailCount and MinutesFactor form a
 * back-off used by both rules: every fifth counted mail raises MinutesFactor, which adds a
 * triangular number of minutes to the wait. Refresh and Clear reset this back-off, and all handler
 * work runs under the inherited _Lock.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Timers;
using static SharkNet2cs.Properties.Settings;

namespace SharkNet2cs.EmailPushService
{
    public class EmailPushServiceControl : BasisEmailPushServiceControl
    {
        public EmailPushServiceControl(Form1 form1) : base(form1) { }

        /// <summary>
        /// Number of counted mails after which the back-off steps up; both rules compare
        /// SendMailCount against it.
        /// </summary>
        private static int MAX_SEND_MAIL_COUNT = 5;

        /// <summary>
        /// Mails counted since the last back-off step or reset. The time rule counts each mail that
        /// carried signals; the count rule counts only mails sent within a minute of the previous
        /// one.
        /// </summary>
        private int SendMailCount;

        /// <summary>
        /// Signal total seen on the last active tick; Clear sets it back to 0.
        /// </summary>
        private int LastMetalCount;

        /// <summary>
        /// Time the count rule last found enough signals; a quiet minute after it drops the
        /// back-off to step 1.
        /// </summary>
        private DateTime LastEventTime = DateTime.Now;

        /// <summary>
        /// Effective window length in minutes for the time rule; it starts at 0, so the first tick
        /// takes the configured base.
        /// </summary>
        private int MailParamSendPerMinutes;

        /// <summary>
        /// Back-off step, where 1 means none; the extra wait is MinutesFactor*(MinutesFactor-1)/2
        /// minutes, which is 0, 1, 3 and 6 for steps 1 to 4.
        /// </summary>
        private int MinutesFactor = 1;

        protected override void _Timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            try
            {
                lock (_Lock)
                {
                    if (Default.MailParamMailServiceActiv == true)
                    {
                        DateTime CurrentDateTime = DateTime.Now;
                        List<MetalSignal> List = _refForm1._coordinator.GetMetalSignalList();
                        MetalSignalList.AddRange(List);
                        // Count after adding this tick's signals; the later checks use it even
                        // after signals have been removed.
                        int MetalCount = MetalSignalList.Count;
                        // Fall 1 Mail wenn Zeit abgelaufen  die verifiert wenn ein Signal dabei ist 
                        if ((Default.MailParamSendPerMinutesActiv == true && Default.MailParamSendPerMetalCountActiv == true)
                                 || (Default.MailParamSendPerMinutesActiv == true && Default.MailParamSendPerMetalCountActiv == false))
                        {
                            // With a base of 10 minutes, the first time the limit is hit gives
                            // 10+0 = 10, the next 10+1 = 11, then 10+3 = 13. The step is raised
                            // after computing, so each level applies its own triangular term.
                            if (SendMailCount >= MAX_SEND_MAIL_COUNT)
                            {
                                if (MinutesFactor <= 0)
                                {
                                    MinutesFactor = 1;
                                }
                                MailParamSendPerMinutes = Default.MailParamSendPerMinutes + MinutesFactor * (MinutesFactor - 1) / 2;

                                MinutesFactor++;



                                SendMailCount = 0;
                            }

                            // MailParamSendPerMinutes darf nie 0 sein
                            if (MailParamSendPerMinutes == 0 || MinutesFactor == 1)
                            {
                                // A zero interval would make the window check below pass on every
                                // tick, so it falls back to the configured base; so does a reset
                                // back-off (MinutesFactor 1), which also takes up a changed base.
                                MailParamSendPerMinutes = Default.MailParamSendPerMinutes;
                            }


                            // A mail goes out only once the window since the last mail has passed.
                            // With count mode active the total must also reach the threshold;
                            // otherwise any count, zero included, sends a mail.
                            if (Default.MailParamLastMailMetalDateTime.AddMinutes(MailParamSendPerMinutes) <= CurrentDateTime)
                            {
                                if (((MetalCount >= Default.MailParamSendPerMetalCount)
                                        && Default.MailParamSendPerMetalCountActiv == true) || (Default.MailParamSendPerMetalCountActiv == false))
                                {
                                    // Both settings must be positive, even when count mode is off.
                                    if (MailParamSendPerMinutes > 0 && Default.MailParamSendPerMetalCount > 0)
                                    {

                                        DateTime LastMetalSignalTime = CurrentDateTime;
                                        if (MetalSignalList.Count > 0)
                                        {
                                            // Index 0 holds the oldest retained signal, so the
                                            // mail spans from it to now; with no signals the span
                                            // collapses to now.
                                            LastMetalSignalTime = MetalSignalList[0].MetalDateTime;
                                        }
                                        // The window restarts at this tick, so the next mail is
                                        // due MailParamSendPerMinutes from now.
                                        Default.MailParamLastMailMetalDateTime = CurrentDateTime;

                                        string messageCaption = string.Join("<br>", GetMetalCountListPerUnit(MetalSignalList.FindAll((x) => (x.MetalDateTime <= CurrentDateTime))));

                                        // Signals shown in the caption are dropped; any stamped
                                        // later than this tick stay for the next window.
                                        MetalSignalList.RemoveAll((x) => (x.MetalDateTime <= CurrentDateTime));

                                        new MetalAlertEmailPushService(_refForm1)
                                        {
                                            Details = Default.MailParamShowDetails,
                                            Caption = messageCaption,
                                            // Zuerst merken dann Zeit vom emailspush setzen
                                            StartTime = LastMetalSignalTime,
                                            EndTime = CurrentDateTime
                                        }.SendAsyncMail();


                                        // A mail without signals ends the burst and resets the
                                        // back-off, so only mails that carried signals count
                                        // toward the limit.
                                        if (MetalCount == 0 || LastMetalSignalTime == CurrentDateTime)
                                        {
                                            SendMailCount = 0;
                                            MinutesFactor = 1;
                                        }
                                        else
                                        {
                                            SendMailCount++;
                                        }


                                        // Persists the settings, including the new last-mail time.
                                        Default.Save();
                                    }
                                }
                            }
                            //Kapselung Zeit Metalsignale Bereinigung 
                            if (Default.MailParamLastMailMetalDateTime.AddMinutes(MailParamSendPerMinutes) <= CurrentDateTime &&
                                    MetalCount < Default.MailParamSendPerMetalCount && Default.MailParamSendPerMetalCountActiv == true)
                            {
                                Default.MailParamLastMailMetalDateTime = CurrentDateTime;
                                MetalSignalList.RemoveAll((x) => (x.MetalDateTime <= CurrentDateTime));
                                MinutesFactor = 1;
                                SendMailCount = 0;
                            }
                        }
                        else if (Default.MailParamSendPerMinutesActiv == false && Default.MailParamSendPerMetalCountActiv == true)
                        {
                            // Zeit spielt keine Rolle
                            if (MetalCount >= Default.MailParamSendPerMetalCount && Default.MailParamSendPerMetalCountActiv == true &&
                                Default.MailParamSendPerMetalCount > 0)
                            {
                                // IDs of the first and last signals of the batch, which is the
                                // first MailParamSendPerMetalCount entries in arrival order; with
                                // a threshold of 3 these are entries 0 and 2.
                                int iMetalSignalStartID = MetalSignalList[0].ID;

                                int iMetalSignalStopID = MetalSignalList[Default.MailParamSendPerMetalCount - 1].ID;

                                // Here hitting the limit only raises the step; no interval is
                                // stored, and the wait is computed directly in the test below.
                                if (SendMailCount >= MAX_SEND_MAIL_COUNT)
                                {
                                    if (MinutesFactor < 1)
                                    {
                                        MinutesFactor = 1;
                                    }
                                    MinutesFactor++;
                                    SendMailCount = 0;
                                }
                                // At step 1 a batch goes out at once. At step 2 one minute must
                                // have passed since the last mail, at step 3 three minutes, at
                                // step 4 six.
                                if ((MinutesFactor > 1 && (Default.MailParamLastMailMetalDateTime.AddMinutes(MinutesFactor * (MinutesFactor - 1) / 2) <= CurrentDateTime)) || MinutesFactor == 1)
                                {
                                    //Hier ist nur die Zeit gültig wenn MinutesFactor größer als 1 ist

                                    CurrentDateTime = MetalSignalList[Default.MailParamSendPerMetalCount - 1].MetalDateTime;

                                    string messageCaption = string.Join("<br>", GetMetalCountListPerUnit(MetalSignalList.GetRange(0, Default.MailParamSendPerMetalCount)));

                                    if (MetalSignalList.Count >= Default.MailParamSendPerMetalCount)
                                    {
                                        MetalSignalList.RemoveRange(0, Default.MailParamSendPerMetalCount);
                                    }

                                    new MetalAlertEmailPushService(_refForm1)
                                    {
                                        Details = Default.MailParamShowDetails,
                                        Caption = messageCaption,
                                        StartTime = Default.MailParamLastMailMetalDateTime,
                                        EndTime = CurrentDateTime,
                                        StartMetalID = iMetalSignalStartID,
                                        EndMetalID = iMetalSignalStopID
                                    }.SendAsyncMail();

                                    // Only a batch that ends within a minute of the previous mail
                                    // counts toward the back-off, so slow arrivals never raise it.
                                    if (Default.MailParamLastMailMetalDateTime.AddMinutes(1) > CurrentDateTime)
                                    {
                                        SendMailCount++;
                                    }
                                    Default.MailParamLastMailMetalDateTime = CurrentDateTime;
                                    Default.Save();
                                }

                                else if (MetalSignalList.Count >= Default.MailParamSendPerMetalCount)
                                {
                                    MetalSignalList.RemoveRange(0, Default.MailParamSendPerMetalCount);
                                }
                                // Set on each tick that has enough signals, whether the batch was
                                // mailed or dropped.
                                LastEventTime = DateTime.Now;
                            }
                            // After a minute without a full batch the back-off returns to step 1.
                            // If a mail went out this tick, CurrentDateTime is the last signal's
                            // time here.
                            if (MinutesFactor > 1 && LastEventTime.AddMinutes(1) <= CurrentDateTime)
                            {
                                SendMailCount = 0;
                                MinutesFactor = 1;
                            }
                        }


                        else if (Default.MailParamSendPerMinutesActiv == false && Default.MailParamSendPerMetalCountActiv == false)
                        {
                            // With both rules off, signals are not kept.
                            Clear();
                        }
                        LastMetalCount = MetalCount;
                    }
                    else
                    {
                        // When the service is switched off, pending signals and the back-off are
                        // reset and the timer stops firing.
                        Clear();
                        _Timer.Enabled = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged here and not rethrown from the timer callback.
                Form1.LogMessageToFile("EmalPushServiceControl._Timer_Elapsed(): " + ex.Message);
            }
        }

        /// <summary>
        /// Resets the back-off before the base refresh runs.
        /// </summary>
        public override void Refresh()
        {
            SendMailCount = 0;
            MinutesFactor = 1;
            base.Refresh();
        }

        /// <summary>
        /// Empties the pending signals and resets all counters. When signals are pending, the
        /// coordinator's list is fetched as well and the returned list is discarded.
        /// </summary>
        private void Clear()
        {
            if (MetalSignalList.Count > 0)
            {
                _refForm1._coordinator.GetMetalSignalList();
                MetalSignalList.Clear();
            }
            MinutesFactor = 1;
            SendMailCount = 0;
            LastMetalCount = 0;
        }

        /// <summary>
        /// Builds one caption line per unit. Three signals from unit 1 and one from unit 2 give two
        /// lines, with counts 3 and 1. Lines are sorted as whole strings, which begin with the unit
        /// name. An empty input gives no lines.
        /// </summary>
        private List<string> GetMetalCountListPerUnit(List<MetalSignal> List)
        {
            List<string> StringList = new List<string>();
            var Query =
                from MetalSignal in List
                group MetalSignal by MetalSignal.UnitNr into MetalSignals
                select new
                {
                    Line = _refForm1.GetUnitName(MetalSignals.Key) + " - " + String.Format(EmailPushServiceStrings.HtmlMetalAlertMetalCount, MetalSignals.Count())
                };

            StringList.AddRange((from x in Query select x.Line).ToArray());
            StringList.Sort();
            return StringList;
        }
    }
}
