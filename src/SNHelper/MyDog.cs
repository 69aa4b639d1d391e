/*
 * Wraps two native functions that read and write a byte range on the software dog, through a
 * managed buffer that is pinned for each call. Setting DogBytes reallocates DogData, so callers
 * set DogAddr and DogBytes first, then fill or read DogData around ReadDog or WriteDog; the native
 * return code lands in Retcode. readDog_Str and writeDog_Str run that sequence for a string,
 * mapping each char to one byte and back, and turn nonzero codes and exceptions into
 * SuccessFailResult values.
 */
using System;
using System.Runtime.InteropServices;
using Mana.ShareModule;
using Mana.ShareModuleV201;
namespace SNHelper
{
    public class MyDog
    {
        /// <summary>
        /// Each entry point takes a byte count, a start address and a pointer to a buffer of at
        /// least that many bytes; the wrappers below treat a return of 0 as success.
        /// </summary>
        [DllImport("Win64dll.dll", CharSet = CharSet.Ansi)]
        public static extern unsafe uint DogRead(uint idogBytes, uint idogAddr, byte* pdogData);

        [DllImport("Win64dll.dll", CharSet = CharSet.Ansi)]
        public unsafe static extern uint DogWrite(uint idogBytes, uint idogAddr, byte* pdogData);

        private uint _DogBytes;
        public uint DogAddr;
        public byte[] DogData;
        public uint Retcode;

        /*
         * 读写字节数
         */
        public uint DogBytes
        {
            get
            {
                return _DogBytes;
            }
            set
            {
                _DogBytes = value;
                // Every assignment allocates a fresh zeroed array, even for an unchanged value, so
                // anything already in DogData is lost; fill the buffer only after setting the
                // size.
                DogData = new byte[_DogBytes];
            }
        }

        public MyDog(ushort num)
        {
            this.DogBytes = num;
        }

        /// <summary>
        /// DogData stays null until DogBytes is set, so ReadDog or WriteDog before that throws.
        /// </summary>
        public MyDog()
        {
        }

        public unsafe void ReadDog()
        {
            // fixed pins DogData so the garbage collector cannot move it while native code uses
            // the pointer; a zero-length buffer makes DogData[0] throw before the native call.
            fixed (byte* pdogData = &(DogData[0]))
            {
                Retcode = DogRead(DogBytes, DogAddr, pdogData);
            }
        }

        public unsafe void WriteDog()
        {
            fixed (byte* pdogData = &(DogData[0]))
            {
                Retcode = DogWrite(DogBytes, DogAddr, pdogData);
            }
        }

        public SuccessFailResult<string> readDog_Str(uint pBegin, uint pLength)
        {
            DogAddr = pBegin;
            DogBytes = pLength;
            // Exceptions from the call, such as a missing DLL or pLength 0, become failure
            // results.
            try
            {
                this.ReadDog();
            }
            catch (Exception ex)
            {
                return SuccessFailResult<string>.createFailResultAutoConcat("Read dog error", ex);
            }
            if (this.Retcode == 0)
            {
                try
                {
                    // Each byte becomes the char with the same code, so bytes 41 42 00 43 give
                    // "AB\0C"; zero bytes stay in the string.
                    return SuccessFailResult<string>.createSuccessResult(new string(Array.ConvertAll<byte, char>(this.DogData, p => (char)p)));
                }
                catch (Exception ex)
                {
                    return SuccessFailResult<string>.createFailResultAutoConcat("Read dog data error", ex);
                }
            }
            else
            {
                return SuccessFailResult<string>.createFailResult("Read dog error code:" + this.Retcode.ToString());
            }
        }

        public SuccessFailResult writeDog_Str(uint pBegin, uint pLength, string pData)
        {
            DogAddr = pBegin;
            // Resets DogData to pLength zero bytes, so any bytes that pData does not cover are
            // written as zero.
            DogBytes = pLength;
            if (string.IsNullOrEmpty(pData)) return SuccessFailResult.createFailResult("写入软件狗数据不能为空");
            // The byte cast keeps only the low 8 bits of each char, so a char above 255 changes;
            // U+0100 becomes 0.
            byte[] lData = Array.ConvertAll<char, byte>(pData.ToCharArray(), p => (byte)p);
            // Copies at most pLength bytes: with pLength 4, "AB" writes 41 42 00 00, and "ABCDEF"
            // writes only "ABCD".
            Array.Copy(lData, DogData, Math.Min(lData.Length, DogData.Length));
            try
            {
                this.WriteDog();
            }
            catch (Exception ex)
            {
                return SuccessFailResult.createFailResultAutoConcat("Write dog data error", ex);
            }
            if (this.Retcode == 0)
            {
                return SuccessFailResult.mSuccessResult;
            }
            else
            {
                return SuccessFailResult.createFailResult("Write dog error code:" + this.Retcode.ToString());
            }
        }

    }
}
