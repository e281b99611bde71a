/*
 * Decodes one text message from a unit into public fields. A message starts with '#', then four
 * hex digits select the message id, then a fixed-width hex payload follows, and that payload is
 * parsed into the fields that id uses. One instance is reused, so each SplitMessage call
 * overwrites only the fields of the current id and leaves all others from earlier messages.
 * Framing and length problems go through LogCommandFault, which logs under the sharkNetNr of the
 * given UnitConfiguration, and any exception during parsing is caught and logged. The boolean
 * result tells the caller whether to keep parsing.
 */
using SharkNet2cs;
using SharkUnits;
using System;

namespace Shark2Interface
{
    /// <summary>
    /// The payload fields are shared by all ids, so what value1..value6, index and the event texts
    /// mean depends on id.
    /// </summary>
    internal class Shark2Command
    {
        // param type
        public int id;

        // params...
        public int unit_nr;
        public int time;
        /// <summary>
        /// 64-bit identifier built from two 8-digit hex words in message 0x0000, low word first.
        /// </summary>
        public long unique_id;
        public int index;
        public int status;
        public int value1, value2;
        public int value3, value4, value5, value6, value7;
        public int sw_version;
        public string event_text1, event_text2, event_text3, event_text4;

        // byte stream
        public byte[] rle_buffer;
        /// <summary>
        /// Up to 64 32-bit words taken from message 0x0104.
        /// </summary>
        public int[] config_buffer;

        // for splitting
        public string _msg;

        // analysis data
        public AnalysisData ad;

        /// <summary>
        /// Allocates the buffers once so every decoded message reuses them; ad starts with all
        /// fields zero.
        /// </summary>
        public Shark2Command()
        {
            rle_buffer = new byte[1024];
            config_buffer = new int[64];
            ad = new AnalysisData(0);
        }

        /// <summary>
        /// Writes the failed message to the exception log under the network number of _uc; an empty
        /// string is skipped.
        /// </summary>
        public void LogCommandFault(string failed_cmd, UnitConfiguration _uc)
        {
            if (failed_cmd != String.Empty)
            {
               String msg_str = "LogCommandFault(): Command faulted - << " + failed_cmd;
               Global.LogExceptionToFile(msg_str, _uc.sharkNetNr);
            }
        }

        /// <summary>
        /// Returns false for null input, an unknown id, a known id whose payload is too short, or
        /// any exception; returns true after a decode, for ids with no payload, and for unframed
        /// input. The short form of 0x0004 and a malformed 0x0701 text are logged but still return
        /// true.
        /// </summary>
        public bool SplitMessage(string msg, UnitConfiguration _uc)
        {
            try
            {
                if ( msg==null )
                    return false;

                _msg = msg;

                // Index 0 is read before Length is checked, so an empty string throws here and
                // ends in the catch with false. Every field below sits at a fixed offset: '#' at
                // 0, the id at 1..4, the payload from 5.
                if (_msg[0] == '#' && _msg.Length >= 5)
                {
                    // Example: "#0800..." gives id 0x0800 (2048).
                    id = Convert.ToInt32(_msg.Substring(1, 4), 16);

                    switch (id)
                    {
                        // ******************************************************
                        case 0x0000:

                            // Unit 2 digits, value1 8, value2 8, unique_id 16, sw_version 8 and
                            // status 2 end at index 48, so index 49 must be '!'.
                            if (_msg.Length >= 50 && _msg[49] == '!')
                            {
                                unit_nr = Convert.ToInt32(_msg.Substring(5, 2), 16);
                                value1 = Convert.ToInt32(_msg.Substring(7, 8), 16);
                                value2 = Convert.ToInt32(_msg.Substring(15, 8), 16);
                                // An 8-digit value read into Int64 stays non-negative, so the OR
                                // below only adds the high word in bits 32..63; for example, low
                                // FFFFFFFF with high 00000001 gives 0x1FFFFFFFF.
                                unique_id = Convert.ToInt64(_msg.Substring(23, 8), 16);
                                unique_id = unique_id | (Convert.ToInt64(_msg.Substring(31, 8), 16) << 32);
                                sw_version = Convert.ToInt32(_msg.Substring(39, 8), 16);
                                status = Convert.ToInt32(_msg.Substring(47, 2), 16);
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;
                        // ******************************************************
                        case 0x0001:

                            if (_msg.Length >= 24)
                            {
                                unit_nr = Convert.ToInt32(_msg.Substring(5, 2), 16);
                                // The wire order is index, value2, value1, which is why value2 is
                                // read before value1.
                                index = Convert.ToInt32(_msg.Substring(7, 4), 16);
                                value2 = Convert.ToInt32(_msg.Substring(11, 4), 16);
                                value1 = Convert.ToInt32(_msg.Substring(15, 8), 16);
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;
                        // ******************************************************
                        case 0x0004:

                            if (_msg.Length >= 26)
                            {
                                time = Convert.ToInt32(_msg.Substring(5, 8), 16);
                                value1 = Convert.ToInt32(_msg.Substring(13, 4), 16);
                                value2 = Convert.ToInt32(_msg.Substring(17, 4), 16);
                                value3 = Convert.ToInt32(_msg.Substring(21, 4), 16);
                                // A message of 26..33 characters carries only three values; it is
                                // logged but still accepted with value4..value6 set to 0. In the
                                // long form, value5 and value6 each need one character past their
                                // field, and they default to 0 and -1 when it is absent.
                                if (_msg.Length >= 34)
                                {
                                    value4 = Convert.ToInt32(_msg.Substring(25, 8), 16);
                                    value5 = _msg.Length >= 36 ? Convert.ToInt32(_msg.Substring(33, 2), 16) : 0;
                                    value6 = _msg.Length >= 44 ? Convert.ToInt32(_msg.Substring(35, 8), 16) : -1;
                                }
                                else
                                {
                                    LogCommandFault(msg, _uc);
                                    value4 = 0;
                                    value5 = 0;
                                    value6 = 0;
                                }
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;

                        // ******************************************************
                        case 0x0006:

                            if (_msg.Length >= 18)
                            {
                                time = Convert.ToInt32(_msg.Substring(5, 8), 16);
                                value1 = Convert.ToInt32(_msg.Substring(13, 4), 16);

                                event_text1 = "";
                                // Each two-digit hex pair becomes one character, until '!' or the
                                // end is reached; for example, "4142!" yields "AB".
                                for (int i = 17; i < _msg.Length; i += 2)
                                {
                                    if (_msg[i] == '!')
                                        break;
                                    char c = (char)Convert.ToInt32(_msg.Substring(i, 2), 16);
                                    event_text1 += c.ToString();
                                }
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;
                        // ******************************************************
                        case 0x000A:

                            if (_msg.Length >= 22)
                            {
                                index = Convert.ToInt32(_msg.Substring(5, 8), 16);
                                value1 = Convert.ToInt32(_msg.Substring(13, 8), 16);

                                // The first decoded tab switches output to event_text2; later tabs
                                // are dropped, so any text after them is also appended to
                                // event_text2.
                                bool first_part = true;
                                event_text1 = "";
                                event_text2 = "";

                                for (int i = 21; i < _msg.Length; i += 2)
                                {
                                    if (_msg[i] == '!')
                                        break;
                                    char c = (char)Convert.ToInt32(_msg.Substring(i, 2), 16);
                                    if (c == '\t')
                                    {
                                        first_part = false;
                                        continue;
                                    }

                                    if (first_part)
                                    {
                                        event_text1 += c.ToString();
                                    }
                                    else
                                    {
                                        event_text2 += c.ToString();
                                    }
                                }
                                event_text1 = event_text1.Trim();
                                event_text2 = event_text2.Trim();
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;
                        // ******************************************************
                        case 0x000B:
                            {
                                // There is no length check here. A message too short for these
                                // fields throws in Substring and ends in the catch.
                                value1 = Convert.ToInt32(_msg.Substring(5, 4), 16);
                                value2 = Convert.ToInt32(_msg.Substring(9, 4), 16);

                                int pos = 13;
                                int count = 0;
                                // One byte is stored per hex pair. More than 1024 pairs run past
                                // rle_buffer, throw, and are caught, returning false.
                                while (pos < _msg.Length && _msg[pos] != '!')
                                {
                                    byte b = (byte)Convert.ToInt32(_msg.Substring(pos, 2), 16);
                                    rle_buffer[count++] = b;
                                    pos += 2;
                                }
                                value3 = count;
                                break;
                            }
                        // ******************************************************
                        case 0x000D:
                            if (_msg.Length < 8)
                            {
                                LogCommandFault(msg, _uc);
                                return false;
                            }
                            unit_nr = Convert.ToInt32(_msg.Substring(5, 2), 16);
                            break;
                        // ******************************************************
                        case 0x000E:

                            if (_msg.Length >= 8)
                            {
                                unit_nr = Convert.ToInt32(_msg.Substring(5, 2), 16);

                                event_text1 = "";
                                // The text starts right after the unit number, one character per
                                // hex pair.
                                int pos = 7;
                                while (pos < _msg.Length && _msg[pos] != '!')
                                {
                                    char c = (char)Convert.ToInt32(_msg.Substring(pos, 2), 16);
                                    event_text1 += c.ToString();
                                    pos += 2;
                                }
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;

                        // ******************************************************
                        case 0x0011:

                            if (_msg.Length >= 8)
                            {
                                // A single byte, read as 0..255.
                                value1 = Convert.ToInt32(_msg.Substring(5, 2), 16);
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;
                        // ******************************************************
                        case 0x0012:

                            if (_msg.Length >= 8)
                            {
                                value1 = Convert.ToInt32(_msg.Substring(5, 2), 16);
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;
                        // ******************************************************
                        case 0x0014:

							if (_msg.Length >= 18)
                            {
                                index = Convert.ToInt32(_msg.Substring(5, 4), 16);
                                value1 = Convert.ToInt32(_msg.Substring(9, 8), 16);
                                break;
                            }
                            LogCommandFault(msg, _uc);
                            return false;

                        // ******************************************************
                        case 0x0030:
						
							if (_msg.Length >= 22)
							{	
								// Convert.ToInt16 treats four digits as signed 16-bit, so "FFF6"
								// gives -10 here. value3 and value4, read with ToInt32, stay in
								// 0..65535, where "FFF6" gives 65526.
								value1 = Convert.ToInt16(_msg.Substring(5, 4), 16);
	                            value2 = Convert.ToInt16(_msg.Substring(9, 4), 16);
								value3 = Convert.ToInt32(_msg.Substring(13, 4), 16);
								value4 = Convert.ToInt32(_msg.Substring(17, 4), 16);
								// value5 is optional; a message of 22..25 characters leaves it at
								// 0.
								if ( _msg.Length >= 26 )
									value5 = Convert.ToInt32(_msg.Substring(21, 4), 16);
								else
									value5 = 0;
								
								break;
							}
							LogCommandFault(msg, _uc);
							return false;

						// ******************************************************
						case 0x0104:

							// The offset 9 plus 64 words of 8 digits gives 521, so a full table
							// plus one more character needs 522 characters.
							if (_msg.Length >= 522)
							{
								value1 = Convert.ToInt32(_msg.Substring(5, 4), 16);

								int pos = 9;
								int count = 0;
								// The count < 64 limit keeps every write inside config_buffer.
								while (pos < _msg.Length && _msg[pos] != '!' && count < 64)
								{
									config_buffer[count++] = Convert.ToInt32(_msg.Substring(pos, 8), 16);
									pos += 8;
								}
								break;
							}
							LogCommandFault(msg, _uc);
							return false;

						// ******************************************************
						case 0x0200:

							if (_msg.Length >= 14)
							{
								value1 = Convert.ToInt32(_msg.Substring(5, 8), 16);
								break;                          
							}

							LogCommandFault(msg, _uc);
							return false;

						// ******************************************************
						case 0x0700:

							// Only '#', the id and exactly one more character are accepted.
							if (_msg.Length == 6)
								break;
							LogCommandFault(msg, _uc);
							return false;

						// ******************************************************
						case 0x0701:

							if (_msg.Length >= 10)
							{
								// value1 is the number of characters that follow, each sent as
								// four hex digits of a UTF-16 code unit.
								value1 = Convert.ToInt32(_msg.Substring(5, 4), 16);

								string text = "";
								int pos = 9;
								int count = 0;
								// Reading stops at '!', at the end of the message, or after value1
								// characters, whichever comes first.
								while (pos < _msg.Length && _msg[pos] != '!' && count < value1)
								{
									ushort code = Convert.ToUInt16(_msg.Substring(pos, 4), 16);
									text += Convert.ToChar(code).ToString();
									count++;
									pos += 4;
								}

								// Exactly six ';'-separated parts map to value3, event_text3,
								// event_text4, value2, event_text1 and event_text2. int.TryParse
								// leaves 0 when a part is not a number. Any other part count is
								// logged, but the message is still accepted.
								string[] parts = text.Split(';');
								if (parts.Length == 6)
								{
									int.TryParse(parts[0], out value3);
									event_text3 = parts[1].Trim();
									event_text4 = parts[2].Trim();
									int.TryParse(parts[3], out value2);
									event_text1 = parts[4].Trim();
									event_text2 = parts[5].Trim();
								}
								else
								{
									LogCommandFault(msg, _uc);
								}
								break;
							}
							LogCommandFault(msg, _uc);
							return false;

						// ******************************************************
						case 0x0703:

							if (_msg.Length < 6)
							{
								LogCommandFault(msg, _uc);
								return false;
							}
							// Anything shorter than 22 characters is logged and rejected; the
							// payload is two 8-digit values.
							if (_msg.Length >= 22)
							{
								value1 = Convert.ToInt32(_msg.Substring(5, 8), 16);
								value2 = Convert.ToInt32(_msg.Substring(13, 8), 16);
								break;
							}
							LogCommandFault(msg, _uc);
							return false;

						// ******************************************************
						case 0x0800:

							// Flags ends at index 80, so 82 characters cover the payload plus one
							// trailing character. Signal, adjustment and speed fields are signed
							// 16-bit through ToInt16, the digital bytes are 0..255 through ToByte,
							// and Position_mm is 32-bit, where "FFFFFFFF" gives -1.
							if (_msg.Length >= 82)
							{
								// ad is a struct field of this object, so these member writes
								// change the stored value in place.
								ad.unitNr = Convert.ToInt32(_msg.Substring(5, 2), 16);
								ad.dataPos = Convert.ToInt32(_msg.Substring(7, 4), 16);

								ad.SignalRawX = Convert.ToInt16(_msg.Substring(11, 4), 16);				ad.SignalRawY = Convert.ToInt16(_msg.Substring(15, 4), 16);
								ad.SignalLowPassX = Convert.ToInt16(_msg.Substring(19, 4), 16); ad.SignalLowPassY = Convert.ToInt16(_msg.Substring(23, 4), 16);
								ad.SignalBandPassX = Convert.ToInt16(_msg.Substring(27, 4), 16); ad.SignalBandPassY = Convert.ToInt16(_msg.Substring(31, 4), 16);
								ad.DetectM = Convert.ToInt16(_msg.Substring(35, 4), 16);

								ad.AdjustMicroX = Convert.ToInt16(_msg.Substring(39, 4), 16); ad.AdjustMicroY = Convert.ToInt16(_msg.Substring(43, 4), 16);
								ad.AdjustFineX = Convert.ToInt16(_msg.Substring(47, 4), 16); ad.AdjustFineY = Convert.ToInt16(_msg.Substring(51, 4), 16);
								ad.AdjustCoarseX = Convert.ToInt16(_msg.Substring(55, 4), 16); ad.AdjustCoarseY = Convert.ToInt16(_msg.Substring(59, 4), 16);

								ad.DigitalInput = Convert.ToByte(_msg.Substring(63, 2), 16); ad.DigitalOutput = Convert.ToByte(_msg.Substring(65, 2), 16);
								ad.Speed_mmps = Convert.ToInt16(_msg.Substring(67, 4), 16); ad.Position_mm = Convert.ToInt32(_msg.Substring(71, 8), 16);
								ad.Flags = Convert.ToInt32(_msg.Substring(79, 2), 16);

								break;
							}
							LogCommandFault(msg, _uc);
							return false;
						// ******************************************************
						case 0x0811:

							if (_msg.Length >= 16)
							{
								unit_nr = Convert.ToInt32(_msg.Substring(5, 2), 16);
								value1 = Convert.ToInt32(_msg.Substring(7, 8), 16);
								break;
							}
							LogCommandFault(msg, _uc);
							return false;
						// ******************************************************
						case 0x0812:

							if (_msg.Length >= 16)
							{
								unit_nr = Convert.ToInt32(_msg.Substring(5, 2), 16);
								value1 = Convert.ToInt32(_msg.Substring(7, 8), 16);
								break;
							}
							LogCommandFault(msg, _uc);
							return false;
						// ******************************************************
						case 0x0900:

							// There is no length check here, so a short message throws and the
							// catch returns false.
							unit_nr = Convert.ToInt32(_msg.Substring(5, 2), 16);
							value1 = Convert.ToInt32(_msg.Substring(7, 8), 16);
							value2 = Convert.ToInt32(_msg.Substring(15, 8), 16);
							break;
						// ******************************************************
						case 0x0002:
						case 0x0003:
						case 0x0005:
						case 0x0007:
						case 0x0008:
						case 0x0009:
						case 0x0702:
						case 0x0810:
							break;
						// ******************************************************						
						default:						
							// Unlike the length failures, an unknown id is not logged.
							return false;  // false to stop parsing
						// ******************************************************
					}
					return true; // true to continue
				}

				// Input that does not start with '#', or is shorter than 5 characters, is logged
				// and marked with id -1, and parsing continues.
				LogCommandFault(msg, _uc);
                id = -1;
                return true;

            }
            catch (Exception ex)
            {
                // Non-hex digits, Substring reads past the end and buffer overruns all land here.
                // The log uses the unit_nr field, which holds whatever value was last written to
                // it.
                string msg_str = Global.GetExceptionString(ex);
                Global.LogExceptionToFile(msg_str, unit_nr);
                return false;
            }
        }
    }
}
