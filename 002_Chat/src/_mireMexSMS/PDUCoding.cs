using System;
using System.Text;

namespace _mireMexSMS
{
    /// <summary>
    /// Reads the SMS-DELIVER PDUs (GSM 03.40) that the modem lists in PDU mode (AT+CMGF=0) for
    /// AT+CMGL and AT+CMGR: service centre, sender, time stamp and text in the 7-bit default
    /// alphabet, 8-bit data or UCS2.
    /// </summary>
    public class PDUCoding
    {
        public enum GSMCode
        {
            Bit7,
            Bit8,
            UCS2,
        }

        // GSM 03.38 default alphabet; ESC (0x1B) leads to the extension table below.
        private const string Gsm7 =
            "@£$¥èéùìòÇ\nØø\rÅåΔ_ΦΓΛΩΠΨΣΘΞ\u001bÆæßÉ !\"#¤%&'()*+,-./0123456789:;<=>?" +
            "¡ABCDEFGHIJKLMNOPQRSTUVWXYZÄÖÑÜ§¿abcdefghijklmnopqrstuvwxyzäöñüà";
        private const string Gsm7ExtCodes = "\u000a\u0014\u0028\u0029\u002f\u003c\u003d\u003e\u0040\u0065";
        private const string Gsm7ExtChars = "\f^{}\\[~]|€";

        /// <summary>Decodes one stored message; false when the PDU is no SMS-DELIVER or is cut short.</summary>
        public bool DecodingMsg(string pdu, ref string cellNumber, ref string content, ref DateTime sendTime, ref GSMCode gsmCode, ref string centerNumber)
        {
            try
            {
                byte[] b = FromHex(pdu.Trim());
                int p = 0;
                int smscLen = b[p++];
                centerNumber = smscLen > 0 ? Address(b, p + 1, b[p], (smscLen - 1) * 2) : "";
                p += smscLen;
                int first = b[p++];
                if ((first & 0x03) != 0)
                {
                    return false;
                }
                int digits = b[p++];
                int oaType = b[p++];
                cellNumber = Address(b, p, oaType, digits);
                p += (digits + 1) / 2;
                p++; // TP-PID
                int dcs = b[p++];
                sendTime = new DateTime(2000 + Bcd(b[p]), Bcd(b[p + 1]), Bcd(b[p + 2]), Bcd(b[p + 3]), Bcd(b[p + 4]), Bcd(b[p + 5]));
                p += 7;
                int udl = b[p++];
                int headerOctets = (first & 0x40) != 0 ? b[p] + 1 : 0;
                gsmCode = Alphabet(dcs);
                if (gsmCode == GSMCode.Bit7)
                {
                    int skip = (headerOctets * 8 + 6) / 7;
                    content = Unpack7(b, p, udl, skip);
                }
                else if (gsmCode == GSMCode.UCS2)
                {
                    content = Encoding.BigEndianUnicode.GetString(b, p + headerOctets, udl - headerOctets);
                }
                else
                {
                    StringBuilder text = new StringBuilder();
                    for (int i = headerOctets; i < udl; i++)
                    {
                        text.Append((char)b[p + i]);
                    }
                    content = text.ToString();
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>The message stored at smsIndex, as AT+CMGL lists it; left empty when its PDU can't be read.</summary>
        public SMSInfo DecodingMsg(string pdu, short smsIndex)
        {
            string cellNumber = "", content = "", centerNumber = "";
            DateTime sendTime = DateTime.Now;
            GSMCode gsmCode = GSMCode.Bit7;
            SMSInfo smsInfo = new SMSInfo();
            smsInfo.SmsIndex = smsIndex;
            if (DecodingMsg(pdu, ref cellNumber, ref content, ref sendTime, ref gsmCode, ref centerNumber))
            {
                smsInfo.CellNumber = cellNumber.Replace("+86", "");
                smsInfo.SmsContent = content.Replace("\0", "");
                smsInfo.HandleTime = sendTime;
                smsInfo.Status = 2;
            }
            return smsInfo;
        }

        private static GSMCode Alphabet(int dcs)
        {
            int alphabet;
            if ((dcs & 0x80) == 0)
            {
                alphabet = (dcs >> 2) & 3;
            }
            else if ((dcs & 0xF0) == 0xF0)
            {
                alphabet = (dcs >> 2) & 1;
            }
            else
            {
                alphabet = (dcs & 0xF0) == 0xE0 ? 2 : 0;
            }
            return alphabet == 0 ? GSMCode.Bit7 : alphabet == 2 ? GSMCode.UCS2 : GSMCode.Bit8;
        }

        // An address of semi-octets (swapped nibbles, F filler), or of packed 7-bit letters.
        private static string Address(byte[] b, int start, int type, int digits)
        {
            if ((type & 0x70) == 0x50)
            {
                return Unpack7(b, start, digits * 4 / 7, 0);
            }
            StringBuilder number = new StringBuilder((type & 0x70) == 0x10 ? "+" : "");
            for (int i = 0; i < digits; i++)
            {
                int nibble = i % 2 == 0 ? b[start + i / 2] & 0x0F : b[start + i / 2] >> 4;
                if (nibble != 0x0F)
                {
                    number.Append("0123456789*#abc"[nibble]);
                }
            }
            return number.ToString();
        }

        private static int Bcd(byte b)
        {
            return (b & 0x0F) * 10 + (b >> 4);
        }

        private static string Unpack7(byte[] b, int start, int septets, int skip)
        {
            StringBuilder text = new StringBuilder();
            bool escape = false;
            for (int i = skip; i < septets; i++)
            {
                int bit = i * 7;
                int at = start + bit / 8;
                int shift = bit % 8;
                int value = b[at] >> shift;
                if (shift > 1)
                {
                    value |= b[at + 1] << (8 - shift);
                }
                value &= 0x7F;
                if (escape)
                {
                    int ext = Gsm7ExtCodes.IndexOf((char)value);
                    text.Append(ext >= 0 ? Gsm7ExtChars[ext] : ' ');
                    escape = false;
                }
                else if (value == 0x1B)
                {
                    escape = true;
                }
                else
                {
                    text.Append(Gsm7[value]);
                }
            }
            return text.ToString();
        }

        internal static byte[] FromHex(string hex)
        {
            byte[] b = new byte[hex.Length / 2];
            for (int i = 0; i < b.Length; i++)
            {
                b[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
            }
            return b;
        }
    }

    /// <summary>
    /// Builds the SMS-SUBMIT PDU (GSM 03.40) that AT+CMGS sends in PDU mode: the service centre
    /// address ("00" when none is set, so the modem uses its own), then the TPDU with the
    /// recipient, UCS2 text (DCS 08, at most 70 characters, as SMSUtil cuts it) and a relative
    /// validity period of 4 days.
    /// </summary>
    public class PDUDeCoding
    {
        /// <summary>Octets of the TPDU, without the service centre part: what AT+CMGS=n takes.</summary>
        public int nLength;

        public string smsDecodedsms(string centerNumber, string cellNumber, string content)
        {
            string smsc = "00";
            string center = (centerNumber ?? "").Trim().TrimStart('+');
            if (center.Length > 0)
            {
                string digits = SemiOctets(center);
                smsc = (digits.Length / 2 + 1).ToString("X2") + "91" + digits;
            }
            string number = cellNumber.Trim();
            string type = number.StartsWith("+") ? "91" : "81";
            number = number.TrimStart('+');
            byte[] text = Encoding.BigEndianUnicode.GetBytes(content);
            StringBuilder tpdu = new StringBuilder("1100");
            tpdu.Append(number.Length.ToString("X2")).Append(type).Append(SemiOctets(number));
            tpdu.Append("0008AA").Append(text.Length.ToString("X2"));
            foreach (byte b in text)
            {
                tpdu.Append(b.ToString("X2"));
            }
            nLength = tpdu.Length / 2;
            return smsc + tpdu.ToString();
        }

        // "8613800100500" -> "683108100005F0": digit pairs swapped, F filling an odd count.
        private static string SemiOctets(string digits)
        {
            if (digits.Length % 2 == 1)
            {
                digits += "F";
            }
            StringBuilder swapped = new StringBuilder();
            for (int i = 0; i < digits.Length; i += 2)
            {
                swapped.Append(digits[i + 1]).Append(digits[i]);
            }
            return swapped.ToString();
        }
    }
}
