/*
 * Wraps a SuperDog dongle session to read and write one data file on the key. Every public read or
 * write first calls login, then opens the file numbered mFileID. login creates the Dog for
 * mFeature on first use and logs in only when the session is not already open. The string and char
 * readers are layered over readDog and turn each byte into one char; writeDogStr likewise maps
 * each char to one byte before calling writeDog. Failures come back as SuccessFailResult values,
 * usually with the DogStatus attached as custom data, rather than as thrown exceptions.
 */
using System;
using SuperDog;
using Mana.ShareModule;
using Mana.Contracts.Share;

namespace Mana.SNHelper
{
    public class SuperDog : IDisposable
    {
        /// <summary>
        /// Created lazily by login and released by Dispose; it stays null until the first read or
        /// write.
        /// </summary>
        Dog mDog;
        public string mVendorCode { get { return @"VENDOR_CODE_PLACEHOLDER"; } }
        public DogFeature mFeature = DogFeature.Default;
        public string mScope = "<dogscope />";
        public int mFileID = 65524;
        Boolean disposedValue;

        public SuperDog()
        {
        }
        /// <summary>
        /// Returns mDoNothing when the session is already open and mSuccess when Login reports
        /// StatusOk or AlreadyLoggedIn. Otherwise it returns a fail result whose text is the status
        /// name and whose custom data is the status itself.
        /// </summary>
        private SuccessFailResult login()
        {
            if (mDog==null)
            {
                mDog = new Dog(mFeature); //获取密钥同时声明调用密钥的功能，具体功能在开发时由厂家定义
            }
            //检测dog是否登入
            if (mDog.IsLoggedIn())
            {
                return SuccessFailResult.mDoNothing;
            }
            DogStatus ds = mDog.Login(mVendorCode, mScope); // 请求访问
            if (ds == DogStatus.StatusOk || ds == DogStatus.AlreadyLoggedIn)
            {
                return SuccessFailResult.mSuccess;
            }
            SuccessFailResult result = SuccessFailResult.createFail(ds.ToString());

            // A NetDllBroken status gets an extra hint appended to the message.
            if (ds == DogStatus.NetDllBroken)
            {
                result.appendInfo(":Library files may be missing?");
            }
            result.setCustomData(ds);
            return result;
        }
        public SuccessFailResult writeDog(byte[] pBytes)
        {
            try
            {
                SuccessFailResult result = login();
                if (result.isFail())
                {
                    return result;
                }
                // The file handle must itself report logged in before it can be used; otherwise a
                // plain fail is returned with no status attached.
                DogFile dogfile = mDog.GetFile(mFileID);
                if (!dogfile.IsLoggedIn())
                {
                    return SuccessFailResult.createFail("Failed to get SN file");
                }
                // Writes the whole array starting at file offset 0.
                DogStatus status = dogfile.Write(pBytes, 0, pBytes.Length);
                if (status != DogStatus.StatusOk)
                {
                    SuccessFailResult result2 = SuccessFailResult.createFail(string.Format("Failed to write SN file,ErrCode{0}", status));
                    result2.setCustomData(status);
                    return result2; 
                }
                return SuccessFailResult.createSuccessResult("Write SN successfully");
            }
            catch (Exception ex)
            {
                // Any exception thrown inside the try, including one from a null pBytes reaching
                // pBytes.Length, is turned into a fail result.
                return SuccessFailResult.createFailResultAutoConcat("Failed to write SN file", ex);
            }
        }
        public SuccessFailResult writeDogStr(string pData)
        {
            if (string.IsNullOrEmpty(pData))
            {
                return SuccessFailResult.createFailResult("Write dongle data cannot be empty");
            }
            // Each char keeps only its low 8 bits, so "AB" becomes the bytes 65 and 66.
            byte[] bytes = Array.ConvertAll<char, byte>(pData.ToCharArray(),p=> (byte)p);
            return writeDog(bytes);
        }
        public SuccessFailResult<byte[]> readDog(uint pBegin, uint pLength)
        {
            try
            {
                SuccessFailResult result = login();
                if (result.isFail())
                {
                    return result.toSuccessFailResult<byte[]>();
                }
                DogFile dogfile = mDog.GetFile(mFileID);
                if (dogfile.IsLoggedIn() == false)
                {
                    return SuccessFailResult<byte[]>.createFail("Failed to get SN file");
                }
                int OldLen = 0;
                // FileSize fills OldLen with the file's size in bytes.
                DogStatus Status = dogfile.FileSize(ref OldLen);
                if (Status != DogStatus.StatusOk)
                {
                    SuccessFailResult <byte[]> result2 = SuccessFailResult<byte[]>.createFail("Failed to get SN file szie");
                    result2.setCustomData(Status);
                    return result2;
                }
                // Only the requested length is compared with the file size. For example, a 16-byte
                // file with a pLength of 20 fails here before any read.
                if (OldLen < pLength)
                {
                    return SuccessFailResult<byte[]>.createFail(string.Format("SN file size does not meet requirements [{0}]", pLength));
                }
                byte[] bytes = new byte[pLength];
                // pBegin is passed as the file offset and the buffer is filled from its start, so
                // a successful result always holds exactly pLength bytes.
                Status = dogfile.Read(bytes, (int)pBegin, bytes.Length);
                if (Status != DogStatus.StatusOk)
                {
                    SuccessFailResult<byte[]> result2 = SuccessFailResult<byte[]>.createFail(string.Format("Failed to read SN file,ErrCode{0}",Status));
                    result2.setCustomData(Status);
                    return result2;
                }
                return SuccessFailResult<byte[]>.createSuccess(bytes);
            }
            catch (Exception ex)
            {
                return SuccessFailResult<byte[]>.createFailResultAutoConcat("Failed to read SN file", ex);
            }
        }
        public SuccessFailResult<char[]> readDogChar(uint pBegin, uint pLength)
        {
            try
            {
                SuccessFailResult<byte[]> result = readDog(pBegin, pLength);
                if (result.mResult != EMSuccessFail.Success)
                {
                    return result.toSuccessFailResult<char[]>();
                }
                // Each byte widens to the char with the same code, which reverses the mapping used
                // in writeDogStr.
                char[] chars = Array.ConvertAll<byte, char>(result.mValue, p => (char)p);
                return result.toSuccessFailResult(chars);
            }
            catch (Exception ex)
            {
                return SuccessFailResult<char[]>.createExceptionFail("Read dog data error", ex);
            }
        }
        public SuccessFailResult<string> readDogStr(uint pBegin, uint pLength)
        {
            try
            {
                SuccessFailResult<char[]> result = readDogChar(pBegin, pLength);
                if (result.mResult != EMSuccessFail.Success)
                {
                    return result.toSuccessFailResult<string>();
                }
                // The success state of the char result is kept; only its value is replaced with a
                // string built from the chars.
                return result.toSuccessFailResult(new string(result.mValue));
            }
            catch (Exception ex)
            {
                return SuccessFailResult<string>.createExceptionFail("Read dog data error", ex);
            }
        }

        /// <summary>
        /// Guarded by disposedValue, so repeated calls do nothing. The Dog is disposed only on the
        /// disposing path, but the reference is cleared either way.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    // dispose managed state (managed objects)
                    if (mDog != null)
                    {
                        mDog.Dispose();
                    }
                }
                mDog = null;
                disposedValue = true;
            }
        }
        public void Dispose()
        {
            // Do not change this code.  Put cleanup code in 'Dispose(bool disposing)' method
            Dispose(disposing: true);
            // Tells the runtime not to run a finalizer for this object, since its cleanup has
            // already been done.
            GC.SuppressFinalize(this);
        }
    }
}
