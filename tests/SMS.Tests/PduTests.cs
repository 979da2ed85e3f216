using System;
using _mireMexSMS;
using NUnit.Framework;

namespace SMS.Tests
{
    /// <summary>The GSM 03.40 PDUs that SMS writes for AT+CMGS and reads from AT+CMGL/AT+CMGR.</summary>
    [TestFixture]
    public class PduTests
    {
        [Test]
        public void Encode_ChineseText_GivesSubmitPduWithUcs2AndServiceCentre()
        {
            PDUDeCoding encoder = new PDUDeCoding();
            string pdu = encoder.smsDecodedsms("+8613800100500", "13912345678", "你好");
            // SMSC: 8 octets, international, semi-octets; SMS-SUBMIT with relative validity,
            // MR 0, recipient 11 digits national, PID 0, DCS 08 (UCS2), VP 4 days, 4 octets of text.
            Assert.AreEqual("0891683108100005F0" + "1100" + "0B81" + "3119325476F8" + "0008AA" + "04" + "4F60597D", pdu);
            Assert.AreEqual(18, encoder.nLength);
        }

        [Test]
        public void Encode_NoServiceCentreAndInternationalNumber()
        {
            PDUDeCoding encoder = new PDUDeCoding();
            string pdu = encoder.smsDecodedsms("", "+8613912345678", "OK");
            Assert.AreEqual("00" + "1100" + "0D91" + "683119325476F8" + "0008AA" + "04" + "004F004B", pdu);
            Assert.AreEqual(19, encoder.nLength);
        }

        [Test]
        public void Decode_SevenBitDeliver_GivesSenderTimeTextAndCentre()
        {
            string sender = "", text = "", centre = "";
            DateTime time = DateTime.MinValue;
            PDUCoding.GSMCode code = PDUCoding.GSMCode.UCS2;
            bool ok = new PDUCoding().DecodingMsg("07911326040000F0040B911346610089F60000208062917314080CC8F71D14969741F977FD07",
                ref sender, ref text, ref time, ref code, ref centre);
            Assert.IsTrue(ok);
            Assert.AreEqual("+31641600986", sender);
            Assert.AreEqual("How are you?", text);
            Assert.AreEqual(new DateTime(2002, 8, 26, 19, 37, 41), time);
            Assert.AreEqual("+31624000000", centre);
            Assert.AreEqual(PDUCoding.GSMCode.Bit7, code);
        }

        [Test]
        public void Decode_Ucs2Deliver_GivesChineseText_AndIndexedMessageDropsPlus86()
        {
            string pdu = "0891683108100005F0" + "04" + "0D91683119325476F8" + "00" + "08" + "42105121430023" + "04" + "4F60597D";
            string sender = "", text = "", centre = "";
            DateTime time = DateTime.MinValue;
            PDUCoding.GSMCode code = PDUCoding.GSMCode.Bit7;
            Assert.IsTrue(new PDUCoding().DecodingMsg(pdu, ref sender, ref text, ref time, ref code, ref centre));
            Assert.AreEqual("+8613912345678", sender);
            Assert.AreEqual("你好", text);
            Assert.AreEqual(new DateTime(2024, 1, 15, 12, 34, 0), time);
            Assert.AreEqual(PDUCoding.GSMCode.UCS2, code);

            SMSInfo info = new PDUCoding().DecodingMsg(pdu, (short)3);
            Assert.AreEqual("13912345678", info.CellNumber);
            Assert.AreEqual("你好", info.SmsContent);
            Assert.AreEqual(3, info.SmsIndex);
        }

        [Test]
        public void Decode_UserDataHeader_IsSkipped()
        {
            // TP-UDHI set; header 05 00 03 A1 02 01 (part 1 of 2 of a concatenated message).
            string pdu = "00" + "44" + "0B813119325476F8" + "00" + "08" + "42105121430023" + "0A" + "050003A10201" + "4F60597D";
            string sender = "", text = "", centre = "";
            DateTime time = DateTime.MinValue;
            PDUCoding.GSMCode code = PDUCoding.GSMCode.Bit7;
            Assert.IsTrue(new PDUCoding().DecodingMsg(pdu, ref sender, ref text, ref time, ref code, ref centre));
            Assert.AreEqual("13912345678", sender);
            Assert.AreEqual("你好", text);
            Assert.AreEqual("", centre);
        }

        [Test]
        public void Decode_SubmitOrBrokenPdu_IsRejected()
        {
            string sender = "", text = "", centre = "";
            DateTime time = DateTime.MinValue;
            PDUCoding.GSMCode code = PDUCoding.GSMCode.Bit7;
            string submit = new PDUDeCoding().smsDecodedsms("", "13912345678", "你好");
            Assert.IsFalse(new PDUCoding().DecodingMsg(submit, ref sender, ref text, ref time, ref code, ref centre));

            SMSInfo info = new PDUCoding().DecodingMsg("0791132604", (short)5);
            Assert.AreEqual(5, info.SmsIndex);
            Assert.AreEqual("", info.CellNumber);
            Assert.AreEqual("", info.SmsContent);
        }

        [Test]
        public void SubStrByChar2_LongText_IsCutInto70CharacterPartsWithMarkers()
        {
            string text = new string('短', 100);
            string[] parts = SMSUtil.SubStrByChar2(text);
            Assert.AreEqual(2, parts.Length);
            Assert.AreEqual(new string('短', 66) + "(续下)", parts[0]);
            Assert.AreEqual("(续上)" + new string('短', 34), parts[1]);
            Assert.AreEqual(new[] { "短信" }, SMSUtil.SubStrByChar2("短信"));
        }
    }
}
