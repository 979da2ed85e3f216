using System;
using Chat.ChatNew;
using NUnit.Framework;

namespace Chat.Tests
{
    /// <summary>
    /// Chat records are stored as GB2312 bytes (ChatUtility.WriteContent) and read back by the
    /// record views and the Cstring/GetContent readers.
    /// </summary>
    [TestFixture]
    public class ContentTests
    {
        [Test]
        public void StoredContent_ReadsBackAsWritten_EmptyOrNullReadsEmpty()
        {
            byte[] stored = ChatUtility.Cbyte("会议<b>记录</b>");
            Assert.AreEqual(15, stored.Length);
            Assert.AreEqual("会议<b>记录</b>", ChatUtility.GetContent(stored));
            Assert.AreEqual("会议<b>记录</b>", ChatUtility.Cstring(stored));

            Assert.AreEqual("", ChatUtility.GetContent(DBNull.Value));
            Assert.AreEqual("", ChatUtility.GetContent(null));
            Assert.AreEqual("", ChatUtility.GetContent(new byte[0]));
            Assert.AreEqual(0, ChatUtility.Cbyte(DBNull.Value).Length);
            Assert.AreEqual(0, ChatUtility.GetNotNullValue(DBNull.Value, "int"));
            Assert.AreEqual("", ChatUtility.GetNotNullValue(null, "string"));
        }
    }
}
