/*
 * Tests Mana.SNHelper.SuperDog writing the serial-number file from offset 0 and reading it by
 * offset and length, on the SDK's in-memory 128-byte file. Failures carry the SDK's DogStatus as
 * custom data. The alias uses global:: because inside Mana.SNHelper.Tests the name SuperDog would
 * resolve to the class Mana.SNHelper.SuperDog.
 */
using System.Text;
using Xunit;
using DogStatus = global::SuperDog.DogStatus;

namespace Mana.SNHelper.Tests
{
    /// <summary>
    /// SuperDog's serial-number file, on the dongle SDK's stand-in.
    /// </summary>
    public class SNHelperTests
    {
        [Fact]
        public void WrittenTextReadsBackAsTheSameText()
        {
            using (var dog = new SuperDog())
            {
                var write = dog.writeDogStr("SN-123");
                Assert.True(write.isSuccess);
                Assert.Equal("Write SN successfully", write.mInfo);
                var read = dog.readDogStr(0, 6);
                Assert.True(read.isSuccess);
                Assert.Equal("SN-123", read.mValue);
                Assert.Equal("SN-123".ToCharArray(), dog.readDogChar(0, 6).mValue);
                // Offset 3 with length 3 of "SN-123" is "123".
                Assert.Equal("123", dog.readDogStr(3, 3).mValue);
            }
            // A new session still reads "SN", because the SDK keeps its files in a static store
            // across instances.
            using (var dog = new SuperDog())
            {
                Assert.Equal(Encoding.ASCII.GetBytes("SN"), dog.readDog(0, 2).mValue);
            }
        }

        [Fact]
        public void EmptyTextTooLongDataAndTooLongReadsFail()
        {
            using (var dog = new SuperDog())
            {
                var empty = dog.writeDogStr("");
                Assert.True(empty.isFail());
                Assert.Equal("Write dongle data cannot be empty", empty.mInfo);
                // 1000 bytes exceed the 128-byte file, so the SDK answers BeyondFileEnd and that
                // status is attached as custom data.
                var tooLong = dog.writeDog(new byte[1000]);
                Assert.Equal("Failed to write SN file,ErrCodeBeyondFileEnd", tooLong.mInfo);
                Assert.Equal(DogStatus.BeyondFileEnd, tooLong.getCustomData<DogStatus>());
                // The 1000-byte read is refused by SuperDog's own size check, with its own
                // message. By contrast, offset 120 plus 16 ends at 136, past 128, so the SDK
                // reports BeyondFileEnd.
                var read = dog.readDogStr(0, 1000);
                Assert.True(read.isFail());
                Assert.Equal("SN file size does not meet requirements [1000]", read.mInfo);
                Assert.Equal("Failed to read SN file,ErrCodeBeyondFileEnd", dog.readDog(120, 16).mInfo);
                var nullData = dog.writeDog(null);
                Assert.StartsWith("Failed to write SN file:", nullData.mInfo);
            }
        }
    }
}
