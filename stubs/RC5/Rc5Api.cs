// Stand-in for RC5.dll, the native file cipher DbScanner calls to secure a batch's images under a
// passphrase. It is RC5-32/12 (Rivest's block cipher: 32-bit words, 12 rounds, the passphrase's bytes as
// the key) in CBC mode, each file starting with its random 8-byte IV and padded as PKCS#7. A test pattern
// file holds a known text encrypted under the passphrase; verifying it refuses any other passphrase.
// Functions give 1 on success and 0 on failure; a session handle is a positive number.
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace RC5
{
    public static class Rc5Api
    {
        private const int Rounds = 12;
        private static readonly byte[] Pattern = Encoding.ASCII.GetBytes("RC5 passphrase test pattern");
        private static readonly Dictionary<int, uint[]> sessions = new Dictionary<int, uint[]>();
        private static int lastHandle;

        /// <summary>A session keyed by the first bufLen characters of the passphrase (1 to 255 bytes).</summary>
        public static int RC5Create(string passPhrase, int bufLen)
        {
            if (passPhrase == null || bufLen < 1 || bufLen > passPhrase.Length)
                return 0;
            byte[] key = Encoding.UTF8.GetBytes(passPhrase.Substring(0, bufLen));
            if (key.Length > 255)
                return 0;
            lock (sessions)
            {
                sessions[++lastHandle] = ExpandKey(key);
                return lastHandle;
            }
        }

        public static int RC5Destroy(int rc5)
        {
            lock (sessions)
                return sessions.Remove(rc5) ? 1 : 0;
        }

        public static int RC5CreateTestPattern(int rc5, string fileName)
        {
            uint[] s = Session(rc5);
            return s != null && Write(fileName, Encrypt(s, Pattern)) ? 1 : 0;
        }

        public static int RC5VerifyTestPattern(int rc5, string fileName)
        {
            uint[] s = Session(rc5);
            byte[] data = s == null ? null : Read(fileName);
            byte[] plain = data == null ? null : Decrypt(s, data);
            return plain != null && Convert.ToBase64String(plain) == Convert.ToBase64String(Pattern) ? 1 : 0;
        }

        public static int RC5EncryptFile(int rc5, string inpFile, string outFile)
        {
            uint[] s = Session(rc5);
            byte[] data = s == null ? null : Read(inpFile);
            return data != null && Write(outFile, Encrypt(s, data)) ? 1 : 0;
        }

        public static int RC5DecryptFile(int rc5, string inpFile, string outFile)
        {
            uint[] s = Session(rc5);
            byte[] data = s == null ? null : Read(inpFile);
            byte[] plain = data == null ? null : Decrypt(s, data);
            return plain != null && Write(outFile, plain) ? 1 : 0;
        }

        private static uint[] Session(int rc5)
        {
            uint[] s;
            lock (sessions)
                return sessions.TryGetValue(rc5, out s) ? s : null;
        }

        private static byte[] Read(string file)
        {
            try { return File.ReadAllBytes(file); }
            catch (Exception) { return null; }
        }

        private static bool Write(string file, byte[] data)
        {
            try { File.WriteAllBytes(file, data); return true; }
            catch (Exception) { return false; }
        }

        private static uint Rol(uint x, uint n) { n &= 31; return (x << (int)n) | (x >> (int)((32 - n) & 31)); }
        private static uint Ror(uint x, uint n) { n &= 31; return (x >> (int)n) | (x << (int)((32 - n) & 31)); }

        /// <summary>The RC5 key schedule: 2 * (rounds + 1) words mixed with the key's words.</summary>
        private static uint[] ExpandKey(byte[] key)
        {
            int c = Math.Max(1, (key.Length + 3) / 4), t = 2 * (Rounds + 1);
            uint[] l = new uint[c];
            for (int i = key.Length - 1; i >= 0; i--)
                l[i / 4] = (l[i / 4] << 8) + key[i];
            uint[] s = new uint[t];
            s[0] = 0xB7E15163;
            for (int i = 1; i < t; i++)
                s[i] = s[i - 1] + 0x9E3779B9;
            uint a = 0, b = 0;
            for (int k = 0, i = 0, j = 0; k < 3 * Math.Max(t, c); k++, i = (i + 1) % t, j = (j + 1) % c)
            {
                a = s[i] = Rol(s[i] + a + b, 3);
                b = l[j] = Rol(l[j] + a + b, a + b);
            }
            return s;
        }

        private static void EncryptBlock(uint[] s, byte[] buf, int at)
        {
            uint a = BitConverter.ToUInt32(buf, at) + s[0], b = BitConverter.ToUInt32(buf, at + 4) + s[1];
            for (int i = 1; i <= Rounds; i++)
            {
                a = Rol(a ^ b, b) + s[2 * i];
                b = Rol(b ^ a, a) + s[2 * i + 1];
            }
            Array.Copy(BitConverter.GetBytes(a), 0, buf, at, 4);
            Array.Copy(BitConverter.GetBytes(b), 0, buf, at + 4, 4);
        }

        private static void DecryptBlock(uint[] s, byte[] buf, int at)
        {
            uint a = BitConverter.ToUInt32(buf, at), b = BitConverter.ToUInt32(buf, at + 4);
            for (int i = Rounds; i >= 1; i--)
            {
                b = Ror(b - s[2 * i + 1], a) ^ a;
                a = Ror(a - s[2 * i], b) ^ b;
            }
            Array.Copy(BitConverter.GetBytes(a - s[0]), 0, buf, at, 4);
            Array.Copy(BitConverter.GetBytes(b - s[1]), 0, buf, at + 4, 4);
        }

        /// <summary>IV, then the padded data chained block by block.</summary>
        private static byte[] Encrypt(uint[] s, byte[] data)
        {
            int pad = 8 - data.Length % 8;
            byte[] buf = new byte[8 + data.Length + pad];
            using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
            {
                byte[] iv = new byte[8];
                rng.GetBytes(iv);
                Array.Copy(iv, buf, 8);
            }
            Array.Copy(data, 0, buf, 8, data.Length);
            for (int i = 0; i < pad; i++)
                buf[8 + data.Length + i] = (byte)pad;
            for (int at = 8; at < buf.Length; at += 8)
            {
                for (int i = 0; i < 8; i++)
                    buf[at + i] ^= buf[at - 8 + i];
                EncryptBlock(s, buf, at);
            }
            return buf;
        }

        /// <summary>The plain data, or null where the length or the padding shows another key.</summary>
        private static byte[] Decrypt(uint[] s, byte[] data)
        {
            if (data.Length < 16 || data.Length % 8 != 0)
                return null;
            byte[] buf = (byte[])data.Clone();
            for (int at = buf.Length - 8; at >= 8; at -= 8)
            {
                DecryptBlock(s, buf, at);
                for (int i = 0; i < 8; i++)
                    buf[at + i] ^= data[at - 8 + i];
            }
            int pad = buf[buf.Length - 1];
            if (pad < 1 || pad > 8)
                return null;
            for (int i = 1; i <= pad; i++)
                if (buf[buf.Length - i] != pad)
                    return null;
            byte[] plain = new byte[buf.Length - 8 - pad];
            Array.Copy(buf, 8, plain, 0, plain.Length);
            return plain;
        }
    }
}
