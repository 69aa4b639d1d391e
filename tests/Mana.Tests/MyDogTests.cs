/*
 * Tests MyDog reading and writing text at an offset and length through the native driver. It also
 * checks that empty text and driver errors come back as fail results with messages.
 */
using SNHelper;
using Xunit;

namespace Mana.Tests
{
    /// <summary>
    /// MyDog through the stand-in for the native dongle driver.
    /// </summary>
    public class MyDogTests
    {
        [Fact]
        public void TextIsWrittenAndReadBackThroughTheDriver()
        {
            var dog = new MyDog();
            Assert.True(dog.writeDog_Str(10, 8, "SN-42").isSuccess);
            var read = dog.readDog_Str(10, 5);
            Assert.True(read.isSuccess);
            Assert.Equal("SN-42", read.mValue);
            // A second MyDog reads the same bytes, so the data outlives the instance. The three
            // bytes of the 8-byte region beyond "SN-42" read back as NUL characters.
            Assert.Equal("SN-42\0\0\0", new MyDog().readDog_Str(10, 8).mValue);
        }

        [Fact]
        public void EmptyTextAndDriverErrorsGiveFailResults()
        {
            var dog = new MyDog();
            Assert.Equal("写入软件狗数据不能为空", dog.writeDog_Str(0, 8, "").mInfo);
            // The driver refuses offset 190 with length 20, and its status code is put into the
            // message. A zero-length read fails with a different prefix.
            Assert.Equal("Read dog error code:1", dog.readDog_Str(190, 20).mInfo);
            Assert.Equal("Write dog error code:1", dog.writeDog_Str(190, 20, "x").mInfo);
            Assert.StartsWith("Read dog error:", dog.readDog_Str(0, 0).mInfo);
        }
    }
}
