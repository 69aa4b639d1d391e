// Stand-in for the dongle vendor's .NET SDK (namespace SuperDog): a plain attached dongle held in
// memory, with only the members that 004's Mana.SNHelper.SuperDog calls. It knows and checks no
// vendor code.
using System;
using System.Collections.Generic;

namespace SuperDog
{
    public enum DogStatus
    {
        StatusOk = 0,
        AlreadyLoggedIn,
        NotLoggedIn,
        BeyondFileEnd,
        NetDllBroken,
    }

    public class DogFeature
    {
        public static DogFeature Default { get; } = new DogFeature();
    }

    public class Dog : IDisposable
    {
        /// <summary>
        /// The dongle's data files by id; they outlive a session, as on a device.
        /// </summary>
        static readonly Dictionary<int, byte[]> sFiles = new Dictionary<int, byte[]>();
        const int cFileSize = 128;
        bool mLoggedIn;

        public Dog(DogFeature pFeature)
        {
        }

        public bool IsLoggedIn()
        {
            return mLoggedIn;
        }

        public DogStatus Login(string pVendorCode, string pScope)
        {
            if (mLoggedIn)
            {
                return DogStatus.AlreadyLoggedIn;
            }
            mLoggedIn = true;
            return DogStatus.StatusOk;
        }

        public DogFile GetFile(int pFileId)
        {
            lock (sFiles)
            {
                if (!sFiles.TryGetValue(pFileId, out byte[] data))
                {
                    data = new byte[cFileSize];
                    sFiles[pFileId] = data;
                }
                return new DogFile(this, data);
            }
        }

        public void Dispose()
        {
            mLoggedIn = false;
        }
    }

    public class DogFile
    {
        readonly Dog mDog;
        readonly byte[] mData;

        internal DogFile(Dog pDog, byte[] pData)
        {
            mDog = pDog;
            mData = pData;
        }

        public bool IsLoggedIn()
        {
            return mDog.IsLoggedIn();
        }

        public DogStatus FileSize(ref int pSize)
        {
            if (!IsLoggedIn()) return DogStatus.NotLoggedIn;
            pSize = mData.Length;
            return DogStatus.StatusOk;
        }

        /// <summary>
        /// Reads pCount bytes from file position pOffset into the start of pBuffer.
        /// </summary>
        public DogStatus Read(byte[] pBuffer, int pOffset, int pCount)
        {
            DogStatus status = check(pOffset, pCount);
            if (status == DogStatus.StatusOk) Array.Copy(mData, pOffset, pBuffer, 0, pCount);
            return status;
        }

        /// <summary>
        /// Writes the first pCount bytes of pBuffer at file position pOffset.
        /// </summary>
        public DogStatus Write(byte[] pBuffer, int pOffset, int pCount)
        {
            DogStatus status = check(pOffset, pCount);
            if (status == DogStatus.StatusOk) Array.Copy(pBuffer, 0, mData, pOffset, pCount);
            return status;
        }

        DogStatus check(int pOffset, int pCount)
        {
            if (!IsLoggedIn()) return DogStatus.NotLoggedIn;
            if (pOffset < 0 || pCount < 0 || pOffset + pCount > mData.Length) return DogStatus.BeyondFileEnd;
            return DogStatus.StatusOk;
        }
    }
}
