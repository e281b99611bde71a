/*
 * Parses single checkweigher messages into the public fields of one CWCommand instance, for two
 * wire formats. SplitMessageTeltek handles ASCII lines that start with a type letter and end in
 * CR/LF. SplitMessageFine handles STX-framed records with fixed-width fields. Both return a
 * success flag and set msgType so the caller knows which fields were just written; malformed input
 * and leftover characters go to LogCommandFault. Fields are not cleared between calls, so older
 * values persist, and SeqCount carries state from one Teltek message to the next. Any exception
 * raised while slicing a message is caught and becomes a false return.
 */
using System;
using System.Linq;
using System.Globalization;
using SharkUnits;

namespace SharkNet2cs
{
    class CWCommand
    {
        /// <summary>
        /// Position in the Teltek report run T, O, P, Q, S, V, W. 'T' sets it to 1, and each later
        /// letter advances it by one only when its predecessor came directly before, so a complete
        /// run ends at 7. Any other or out-of-order message resets it to 0, and SplitMessageFine
        /// resets it on every call.
        /// </summary>
        public int SeqCount = 0;
        /// <summary>
        /// Stays -1 until a 'Y' message is parsed; a 'Y' whose number fails to parse writes 0 here,
        /// because TryParse always sets its out value.
        /// </summary>
        public int batchNumber = -1;
        //Teltek old commands:
        public int tu2_mode = 1;
        /// <summary>
        /// Set by a Teltek 'T' message, and in the Fine format by the two characters after STX.
        /// </summary>
        public int prodNr;
        /// <summary>
        /// Holds a CWCmdType value cast to int, 0 for an unknown message, or 4 for a Fine
        /// acknowledge frame. Several branches set it only on a successful parse, so after a false
        /// return it may still hold the previous message's type.
        /// </summary>
        public int msgType;
        public int grade;
        public double[] Weights = new double[8];
        /// <summary>
        /// Teltek slots: Q writes 0, O writes 1, P writes 2, S writes 3. The Fine 'A' record fills
        /// 0 to 3 in field order; slot 4 is never written here.
        /// </summary>
        public int[] Counts = new int[5];
        /// <summary>
        /// 'X' sets listNr together with listName, or listCount alone, depending on whether its
        /// payload contains a comma.
        /// </summary>
        public int listNr, listCount;
        public string prodName, modelName, listName;
        public int send_mode;
        public int motor_status;
        public int belt_speed;
        /// <summary>
        /// Cleared by every 'Y' message of 2 to 6 characters, whether or not its number parses;
        /// nothing in this class sets it true.
        /// </summary>
        public bool IsRequestBatchNumber = false;

        public CWCommand() { }

        /// <summary>
        /// Logs a failed or leftover message under the unit's sharkNetNr after stripping line
        /// endings and outer whitespace. ExtStr is placed before the fault text, for example "Rest:
        /// " for trailing characters. An empty string logs nothing.
        /// </summary>
        public void LogCommandFault(string failed_cmd, UnitConfiguration _uc, string ExtStr = "")
        {
            if (failed_cmd != string.Empty)
            {
                string failed = failed_cmd.TrimEnd('\r', '\n').TrimEnd('\r', '\n').Trim();
                Global.LogExceptionToFile("LogCommandFault(): " + ExtStr + " Command faulted - << " + failed, _uc.sharkNetNr);
            }


        }

        /// <summary>
        /// The first character of the trimmed line selects the message type, and the following
        /// characters carry its value. _cw is used only when two 'B' weight records arrive joined
        /// in one line. Characters beyond a type's fixed length are collected in Rest and logged
        /// after the switch.
        /// </summary>
        public bool SplitMessageTeltek(string msg,UnitConfiguration _uc,Checkweigher _cw)
        {
            try
            {
                bool b = false;
                string Rest = string.Empty;

                // At least 3 characters are needed so that both terminator indexes checked next
                // exist.
                if ((msg == null) || (msg.Length < 3)) return false;
                // The line is rejected only when the last character is not '\n' and the one before
                // it is not '\r'; either condition alone lets it through.
                if ((msg[msg.Length - 1] != '\n') && (msg[msg.Length - 2] != '\r')) return false;

                // After trimming, msg holds just the type letter and payload, so every length test
                // below counts only those characters; "C1\r\n" becomes "C1" with length 2.
                msg = msg.TrimEnd('\r', '\n').TrimEnd('\r', '\n').Trim();

                switch (msg[0])
                {
                    case 'A':
                        if (msg.Length >= 4)
                        {
                            SeqCount = 0;
                            // The model name is the 3 characters after 'A', so "A123" gives "123";
                            // anything from index 4 on becomes Rest.
                            modelName = msg.Substring(1, 3);
                            msgType = (int)CWCmdType.MSG_MODEL;
                            if (msg.Length - 4 > 0) Rest = msg.Substring(4, msg.Length - 4);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'B':
                        if (msg.Length >= 6)
                        {
                            SeqCount = 0;
                            // A single 'B' means one weight record. More than one means several
                            // records were read together and must be handled one at a time.
                            if (msg.Count(x => x.Equals('B')) == 1)
                            {
                                // The weight lies between the leading 'B' and the final grade
                                // digit, so "B12.502" yields "12.50" with grade code '2', which
                                // maps to Okay.
                                string weight = msg.Substring(1, msg.Length - 2);
                                b = Double.TryParse(weight, NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[0]);
                                switch (msg[msg.Length - 1]) // GradeCode
                                {
                                    case '0':
                                        grade = (int)ClassifyResult.Under;
                                        break;
                                    case '1':
                                        grade = (int)ClassifyResult.Over;
                                        break;
                                    case '2':
                                        grade = (int)ClassifyResult.Okay;
                                        break;
                                    case '3':
                                        grade = (int)ClassifyResult.Invalid;// unknown
                                        break;
                                    default:
                                        grade = -2;// unknown and never used
                                        break;
                                }
                                msgType = (int)CWCmdType.MSG_WEIGHT;
                            }
                            else // double command received in one message
                            {
                                // Splitting on 'B' removes the letter, so it is added back along
                                // with CR/LF to rebuild complete lines: "B12.502B13.001" becomes
                                // "B12.502\r\n" and "B13.001\r\n". b stays false for this combined
                                // line.
                                var commands = msg.Split(new char[] { 'B' }, StringSplitOptions.RemoveEmptyEntries);
                                for (int i=0;i<commands.Length;i++)
                                    _cw.ProcessMessage("B" + commands[i] + "\r\n");
                            }
                                
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'C':
                        if (msg.Length >= 2)
                        {
                            SeqCount = 0;
                            // Only the digit at index 1 is read, and msgType and b change only if
                            // it parses. 'D' and 'K' below use the same layout.
                            if (Int32.TryParse(msg.Substring(1, 1), out send_mode)) { msgType = (int)CWCmdType.MSG_SEND_MODE; b = true; }
                            if (msg.Length - 2 > 0) Rest = msg.Substring(2, msg.Length - 2);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'D':
                        if (msg.Length >= 2)
                        {
                            SeqCount = 0;
                            if (Int32.TryParse(msg.Substring(1, 1), out motor_status)) { msgType = (int)CWCmdType.MSG_MOTOR_STATUS; b = true; }
                            if (msg.Length - 2 > 0) Rest = msg.Substring(2, msg.Length - 2);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'G':
                        if (msg.Length >= 7)
                        {
                            SeqCount = 0;
                            // The parse covers everything after 'G', and characters from index 9
                            // on are also logged as Rest.
                            b = Double.TryParse(msg.Substring(1, msg.Length - 1), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[0]); msgType = (int)CWCmdType.MSG_PASS_WEIGHT;
                            if (msg.Length - 9 > 0) Rest = msg.Substring(9, msg.Length - 9);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    // 'H', 'I' and 'J' share the 'G' layout and length limits; they differ only in
                    // the Weights slot and msgType they set.
                    case 'H':
                        if (msg.Length >= 7)
                        {
                            SeqCount = 0;
                            b = Double.TryParse(msg.Substring(1, msg.Length - 1), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[6]); msgType = (int)CWCmdType.MSG_TARE_WEIGHT;
                            if (msg.Length - 9 > 0) Rest = msg.Substring(9, msg.Length - 9);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'I':
                        if (msg.Length >= 7)
                        {
                            SeqCount = 0;
                            b = Double.TryParse(msg.Substring(1, msg.Length - 1), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[3]); msgType = (int)CWCmdType.MSG_TO1;
                            if (msg.Length - 9 > 0) Rest = msg.Substring(9, msg.Length - 9);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'J':
                        if (msg.Length >= 7)
                        {
                            SeqCount = 0;
                            b = Double.TryParse(msg.Substring(1, msg.Length - 1), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[1]); msgType = (int)CWCmdType.MSG_TU1;
                            if (msg.Length - 9 > 0) Rest = msg.Substring(9, msg.Length - 9);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'K':
                        if (msg.Length >= 2)
                        {
                            SeqCount = 0;
                            // tu2_mode starts at 1, but a failed parse here sets it to 0 because
                            // TryParse always writes its out value.
                            if (Int32.TryParse(msg.Substring(1, 1), out tu2_mode)) { msgType = (int)CWCmdType.MSG_TU2_MODE; b = true; }
                            if (msg.Length - 2 > 0) Rest = msg.Substring(2, msg.Length - 2);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'L':
                        if (msg.Length >= 3)
                        {
                            SeqCount = 0;
                            // Three characters are required, yet only the digit at index 1 is
                            // read. The character at index 2 is neither parsed nor logged, and
                            // Rest starts at index 3.
                            if (Int32.TryParse(msg.Substring(1, 1), out belt_speed)) { msgType = (int)CWCmdType.MSG_BELT_SPEED; b = true; }
                            if (msg.Length - 3 > 0) Rest = msg.Substring(3, msg.Length - 3);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'O':
                        if (msg.Length >= 6)
                        {
                            // The run advances only directly after 'T', moving SeqCount from 1 to
                            // 2. P, Q, S, V and W each expect the step before them, so T, O, P
                            // gives 1, 2, 3 while T, P gives 1, 0.
                            SeqCount = (SeqCount == 1) ? (SeqCount + 1) : 0; //set sequence, do not continue.
                            // The count is parsed from everything after the letter. Characters
                            // from index 6 on are also logged as Rest; P, Q and S follow the same
                            // pattern.
                            if (Int32.TryParse(msg.Substring(1, msg.Length - 1), out Counts[1])) { msgType = (int)CWCmdType.MSG_UNDERCNT; b = true; }
                            if (msg.Length - 6 > 0) Rest = msg.Substring(6, msg.Length - 6);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'P':
                        if (msg.Length >= 6)
                        {
                            SeqCount = (SeqCount == 2) ? (SeqCount + 1) : 0; //set sequence, do not continue.
                            if (Int32.TryParse(msg.Substring(1, msg.Length - 1), out Counts[2])) { msgType = (int)CWCmdType.MSG_OVERCNT; b = true; }
                            if (msg.Length - 6 > 0) Rest = msg.Substring(6, msg.Length - 6);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'Q':
                        if (msg.Length >= 6)
                        {
                            SeqCount = (SeqCount == 3) ? (SeqCount + 1) : 0; //set sequence, do not continue.
                            if (Int32.TryParse(msg.Substring(1, msg.Length - 1), out Counts[0])) { msgType = (int)CWCmdType.MSG_PASSCNT; b = true; }
                            if (msg.Length - 6 > 0) Rest = msg.Substring(6, msg.Length - 6);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'S':
                        if (msg.Length >= 6)
                        {
                            SeqCount = (SeqCount == 4) ? (SeqCount + 1) : 0; //set sequence, do not continue.
                            if (Int32.TryParse(msg.Substring(1, msg.Length - 1), out Counts[3])) { msgType = (int)CWCmdType.MSG_INVALIDCNT; b = true; }
                            if (msg.Length - 6 > 0) Rest = msg.Substring(6, msg.Length - 6);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'T':
                        if (msg.Length >= 4)
                        {
                            // 'T' starts a new run unconditionally, even in the middle of an
                            // unfinished one.
                            SeqCount = 1; //set sequence, do not continue.
                            if (Int32.TryParse(msg.Substring(1, msg.Length - 1), out prodNr)) { msgType = (int)CWCmdType.MSG_ACK; b = true; }
                            if (msg.Length - 4 > 0) Rest = msg.Substring(4, msg.Length - 4);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'U':
                        SeqCount = 0;
                        // 'U' accepts any text as the product name and returns true even when the
                        // name is empty, after logging the bare letter.
                        if (msg.Length > 1) prodName = msg.Substring(1, msg.Length - 1);
                        else { LogCommandFault(msg, _uc); prodName = ""; }
                        b = true; msgType = (int)CWCmdType.MSG_PRODNAME;
                        break;
                    case 'V':
                        if (msg.Length >= 8)
                        {
                            SeqCount = (SeqCount == 5) ? (SeqCount + 1) : 0; //set sequence, do not continue.
                            b = Double.TryParse(msg.Substring(1, msg.Length - 1), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[5]); msgType = (int)CWCmdType.MSG_AVGWEIGH;
                            if (msg.Length - 8 > 0) Rest = msg.Substring(8, msg.Length - 8);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'W':
                        if (msg.Length >= 5)
                        {
                            SeqCount = (SeqCount == 6) ? (SeqCount + 1) : 0; //set sequence, do not continue.
                            b = Double.TryParse(msg.Substring(1, msg.Length - 1), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[7]); msgType = (int)CWCmdType.MSG_STDDEV;
                            if (msg.Length - 5 > 0) Rest = msg.Substring(5, msg.Length - 5);
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    case 'X':
                        SeqCount = 0;
                        // Without a comma the split yields one element. "X12" sets listCount to 12
                        // as a list size, and "X3,Name" sets listNr 3 and listName "Name". Fields
                        // after a second comma are ignored, and a bare "X" yields an empty string
                        // that fails to parse.
                        string[] l = msg.Substring(1, msg.Length - 1).Split(',');
                        if (l.Length > 1)
                        {
                            b = Int32.TryParse(l[0], out listNr); listName = l[1]; msgType = (int)CWCmdType.MSG_PRODITEM;
                        }
                        else
                        {
                            b = Int32.TryParse(l[0], out listCount); msgType = (int)CWCmdType.MSG_PRODLISTSIZE;
                        }
                        break;
                    case 'E':
                        SeqCount = 0; //Request for many commands
                        b = true;
                        msgType = (int)CWCmdType.MSG_NEWBATCH; //Reply for this request not as usual with ASCII names AADD
                        // 'E' takes no payload, so any character after it is logged as Rest while
                        // the result stays true.
                        if (msg.Length - 1 > 0) Rest = msg.Substring(1, msg.Length - 1);
                        break;
                    case 'Y':
                        // Accepts 1 to 5 characters after 'Y'; NumberStyles.Any also admits signs,
                        // surrounding spaces and thousands separators.
                        if (msg.Length >= 2 && msg.Length <= 6)
                        {
                            IsRequestBatchNumber = false;
                            SeqCount = 0;
                            if (Int32.TryParse(msg.Substring(1, msg.Length - 1), NumberStyles.Any
                            , CultureInfo.InvariantCulture, out batchNumber))
                            {
                                msgType = (int)CWCmdType.MSG_BATCHNUMBEROK;
                                b = true;
                            }
                        }
                        else
                            LogCommandFault(msg, _uc);
                        break;
                    default:
                        // An unknown first letter is logged, msgType becomes 0 and b stays false.
                        LogCommandFault(msg, _uc);
                        msgType = 0;
                        break;
                }
                // Leftover characters are only logged and never turn a successful parse into a
                // failure.
                if (Rest != string.Empty) LogCommandFault(Rest, _uc, "Rest: ");
                return b;

            }
            catch { return false; }
        }

        /// <summary>
        /// Characters 1 and 2 hold prodNr, character 3 selects the record kind, and the payload
        /// starts at index 4. Records of 11 or more characters carry data, while a short frame of
        /// STX, the ASCII ACK control character and ETX is an acknowledgement.
        /// </summary>
        public bool SplitMessageFine(string msg , UnitConfiguration _uc)
        {
            try
            {
                bool b = false;

                SeqCount = 0;

                // An empty string throws on msg[0] and is caught, returning false.
                if ((msg == null) || (msg[0] != (char)CWOperations.STX)) return false;

                // Default message?
                if (msg.Length >= 11)
                {
                    // b starts with the product-number result, and most kinds below combine it
                    // with &=, so every field they read must parse.
                    b = Int32.TryParse(msg.Substring(1, 2), out prodNr);
                    switch (msg[3])//GradeCode
                    {
                        // O, P and U read one 6-character weight at index 4. The 11-character
                        // frame STX "05P012.50" ETX gives prodNr 5, grade Okay and weight 12.50.
                        case 'O': grade = (int)ClassifyResult.Over; b &= Double.TryParse(msg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[0]); msgType = (int)CWCmdType.MSG_W; break;
                        case 'P': grade = (int)ClassifyResult.Okay; b &= Double.TryParse(msg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[0]); msgType = (int)CWCmdType.MSG_W; break;
                        case 'U': grade = (int)ClassifyResult.Under; b &= Double.TryParse(msg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[0]); msgType = (int)CWCmdType.MSG_W; break;
                        // 'M' sets grade -1 and combines with |=, so it succeeds when either the
                        // product number or the weight parses.
                        case 'M': grade = -1; b |= Double.TryParse(msg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[0]); msgType = (int)CWCmdType.MSG_W; break;
                        case 'A':
                            // Layout: seven 6-character weights from index 4 to 45, Counts[0] as 6
                            // characters at 46, then three 4-character counts at 52, 56 and 60,
                            // ending at index 63.
                            if (msg.Length >= 64)
                            {//40 data bytes in 4 weights + counters
                                b &= Double.TryParse(msg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[0]);
                                b &= Double.TryParse(msg.Substring(10, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[1]);
                                b &= Double.TryParse(msg.Substring(16, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[2]);
                                b &= Double.TryParse(msg.Substring(22, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[3]);
                                b &= Double.TryParse(msg.Substring(28, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[4]);
                                b &= Double.TryParse(msg.Substring(34, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[5]);
                                b &= Double.TryParse(msg.Substring(40, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[6]);
                                b &= Int32.TryParse(msg.Substring(46, 6), out Counts[0]);
                                b &= Int32.TryParse(msg.Substring(52, 4), out Counts[1]);
                                b &= Int32.TryParse(msg.Substring(56, 4), out Counts[2]);
                                b &= Int32.TryParse(msg.Substring(60, 4), out Counts[3]);
                            }
                            else if (msg.Length >= 36)
                            {//20 data bytes in 3 weights + counters
                                // The shorter record has three 6-character weights at 4, 10 and
                                // 16, with the fields at 10 and 16 each copied into two slots. Its
                                // counts sit at 22 (6 characters) and at 28 and 32 (4 characters
                                // each).
                                b &= Double.TryParse(msg.Substring(4, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[0]);
                                b &= Double.TryParse(msg.Substring(10, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[1]);
                                b &= Double.TryParse(msg.Substring(10, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[2]); //overweight & underweight
                                b &= Double.TryParse(msg.Substring(16, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[3]);
                                b &= Double.TryParse(msg.Substring(16, 6), NumberStyles.Any, CultureInfo.InvariantCulture, out Weights[4]); //underweight & overweight
                                Weights[5] = Weights[6] = 0.0;
                                b &= Int32.TryParse(msg.Substring(22, 6), out Counts[0]);
                                b &= Int32.TryParse(msg.Substring(28, 4), out Counts[1]);
                                b &= Int32.TryParse(msg.Substring(32, 4), out Counts[2]);
                                Counts[3] = 0;
                            }
                            else
                            {
                                // Too short for either layout, so the record is logged and
                                // reported as a failure, though msgType is still set to MSG_A
                                // below.
                                LogCommandFault(msg, _uc);
                                b = false;
                            }
                            msgType = (int)CWCmdType.MSG_A;
                            break;
                        case 'N':
                            if (msg.Length >= 12)
                            {
                                // The product name is the 8 characters at indexes 4 to 11 with
                                // padding trimmed; b reflects only the product-number parse.
                                prodName = msg.Substring(4, 8);
                                prodName = prodName.Trim();
                                msgType = (int)CWCmdType.MSG_C;
                            }
                            else
                                LogCommandFault(msg, _uc);
                            break;
                        // An unknown kind letter fails and resets msgType to 0 without logging.
                        default: b = false; msgType = 0; break;
                    }

                }
                else if (msg.Length >= 3 && msg[1] == 0x06 && msg[2] == (char)CWOperations.ETX)
                {
                    // This branch is reached only for frames shorter than 11 characters, and it
                    // sets msgType to the literal 4.
                    msgType = 4; b = true;
                }
                else
                {
                    // Any other short frame is logged and returns false.
                    LogCommandFault(msg, _uc);
                }

                return b;

            }
            catch { return false; }
        }
    }
}
