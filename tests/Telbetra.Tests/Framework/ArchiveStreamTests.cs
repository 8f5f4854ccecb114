using Telbetra.Framework.IO;
using Xunit;

namespace Telbetra.Tests.Framework
{
    /// <summary>
    /// The archive stream reads back what it wrote, in the record layout of the construction kernel.
    /// </summary>
    public class ArchiveStreamTests
    {
        [Fact]
        public void ReadsBackWhatItWrote()
        {
            var stream = new ArchiveStream(16);
            stream.WriteInt32(3);
            stream.WriteString("Flügel");
            stream.WriteBoolean(true);
            stream.WriteBytes(new byte[] { 7, 0, 255, 255, 65, 0 });

            var reader = ArchiveStream.FromByteArray(stream.ToArray());
            Assert.Equal(3, reader.ReadInt32());
            Assert.Equal("Flügel", reader.ReadString());
            Assert.True(reader.ReadBoolean());

            // A record's Short, Boolean (16 bits, -1) and Char fields.
            short number = 0;
            bool flag = false;
            char letter = ' ';
            reader.Deserialize(ref number);
            reader.Deserialize(ref flag);
            reader.Deserialize(ref letter);
            Assert.Equal(7, number);
            Assert.True(flag);
            Assert.Equal('A', letter);
        }
    }
}
