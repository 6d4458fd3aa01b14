/*
 * Converts longitude/latitude pairs to and from raw bytes, using 16 bytes per pair. It does this
 * by laying two doubles and sixteen single bytes over the same storage in one struct, so the bytes
 * follow the machine's native layout of a double. The Pack overloads turn pairs into byte arrays,
 * and Read, Unpack and UnpackToArray turn 16-byte records back into pairs. PackShpsAsShp, called
 * by the list Pack, joins several pair arrays into one buffer behind a header of marker records.
 * UnpackToArrays looks for that header to split the buffer into the same arrays again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace brivodex.br.utils
{
    /// <summary>
    /// lon shares storage with b0..b7 and lat with b8..b15. Writing a double sets the eight bytes
    /// at its offset, and writing those bytes sets the double.
    /// </summary>
    [StructLayout(LayoutKind.Explicit)]
    public struct DoublesAndBytes
    {
        [FieldOffset(0)]
        public Double lon;
        [FieldOffset(8)]
        public Double lat;

        [FieldOffset(0)]
        public Byte b0;
        [FieldOffset(1)]
        public Byte b1;
        [FieldOffset(2)]
        public Byte b2;
        [FieldOffset(3)]
        public Byte b3;
        [FieldOffset(4)]
        public Byte b4;
        [FieldOffset(5)]
        public Byte b5;
        [FieldOffset(6)]
        public Byte b6;
        [FieldOffset(7)]
        public Byte b7;
        [FieldOffset(8)]
        public Byte b8;
        [FieldOffset(9)]
        public Byte b9;
        [FieldOffset(10)]
        public Byte b10;
        [FieldOffset(11)]
        public Byte b11;
        [FieldOffset(12)]
        public Byte b12;
        [FieldOffset(13)]
        public Byte b13;
        [FieldOffset(14)]
        public Byte b14;
        [FieldOffset(15)]
        public Byte b15;


        /// <summary>
        /// Decodes the records from start up to stop and expects stop - start to be a multiple of
        /// 16, giving (stop - start) / 16 pairs. For example, start 48 and stop 80 give two pairs.
        /// </summary>
        private static DoublesAndBytes[] UnpackToArray(byte[] b, int start, int stop)
        {
            DoublesAndBytes[] result = new DoublesAndBytes[(stop - start) / 16];
            int m = 0;
            for (int k = start; k < stop; k += 16)
            {
                // Filling every byte of the overlay makes d.lon and d.lat read back exactly the
                // doubles that were stored.
                DoublesAndBytes d = new DoublesAndBytes();
                d.b0 = b[k];
                d.b1 = b[k + 1];
                d.b2 = b[k + 2];
                d.b3 = b[k + 3];
                d.b4 = b[k + 4];
                d.b5 = b[k + 5];
                d.b6 = b[k + 6];
                d.b7 = b[k + 7];
                d.b8 = b[k + 8];
                d.b9 = b[k + 9];
                d.b10 = b[k + 10];
                d.b11 = b[k + 11];
                d.b12 = b[k + 12];
                d.b13 = b[k + 13];
                d.b14 = b[k + 14];
                d.b15 = b[k + 15];
                result[m++] = d;

            }
            return result;
        }



        /// <summary>
        /// Joins byte arrays as a header record (-200, count), then one (-200, byteLength) record
        /// per array, then the arrays back to back. For two arrays of 32 and 48 bytes, the result
        /// has 16 * 3 + 80 = 128 bytes, and the data starts at offset 48. A list of exactly one
        /// array is returned as that same array with no header, and UnpackToArrays reads it as a
        /// plain list. An empty list gives a single 16-byte header with a count of 0.
        /// </summary>
        public static byte[] PackShpsAsShp(List<byte[]> list)
        {
            if (list.Count == 1)
                return list[0];
            int total = 0;
            foreach (byte[] b in list)
                total += b.Length;
            byte[] result = new byte[16 * (1 + list.Count) + total];
            DoublesAndBytes db = new DoublesAndBytes();
            // -200 is the marker that UnpackToArrays tests for (a longitude below -199) to detect
            // this layout. The count itself is stored as a double in lat.
            db.lon = -200.0;
            db.lat = list.Count;
            Insert(db, result, 0);
            int k = 1;
            foreach (byte[] b in list)
            {
                db = new DoublesAndBytes();
                db.lon = -200.0;
                db.lat = b.Length;
                Insert(db, result, k++);
            }
            // k is now 1 + list.Count, so the data starts right after the last header record.
            int start = k * 16;
            foreach (byte[] b in list)
            {
                for (int m = 0; m < b.Length; m++)
                    result[start + m] = b[m];
                start += b.Length;
            }
            return result;
        }



        /// <summary>
        /// Writes the 16 bytes of db as record k, at offset 16 * k. The caller must size result so
        /// that this record fits.
        /// </summary>
        private static void Insert(DoublesAndBytes db, byte[] result, int k)
        {
            result[16 * k] = db.b0;
            result[16 * k + 1] = db.b1;
            result[16 * k + 2] = db.b2;
            result[16 * k + 3] = db.b3;
            result[16 * k + 4] = db.b4;
            result[16 * k + 5] = db.b5;
            result[16 * k + 6] = db.b6;
            result[16 * k + 7] = db.b7;
            result[16 * k + 8] = db.b8;
            result[16 * k + 9] = db.b9;
            result[16 * k + 10] = db.b10;
            result[16 * k + 11] = db.b11;
            result[16 * k + 12] = db.b12;
            result[16 * k + 13] = db.b13;
            result[16 * k + 14] = db.b14;
            result[16 * k + 15] = db.b15;
        }


        /// <summary>
        /// Reads record k, the 16 bytes at offset 16 * k, back into a pair.
        /// </summary>
        public static DoublesAndBytes Read(byte[] b, int k)
        {
            return new DoublesAndBytes
            {
                b0 = b[k * 16],
                b1 = b[k * 16 + 1],
                b2 = b[k * 16 + 2],
                b3 = b[k * 16 + 3],
                b4 = b[k * 16 + 4],
                b5 = b[k * 16 + 5],
                b6 = b[k * 16 + 6],
                b7 = b[k * 16 + 7],
                b8 = b[k * 16 + 8],
                b9 = b[k * 16 + 9],
                b10 = b[k * 16 + 10],
                b11 = b[k * 16 + 11],
                b12 = b[k * 16 + 12],
                b13 = b[k * 16 + 13],
                b14 = b[k * 16 + 14],
                b15 = b[k * 16 + 15]
            };
        }


        public static byte[] Pack(double lon, double lat)
        {
            return Pack(new DoublesAndBytes { lon = lon, lat = lat });
        }


        public static byte[] Pack(DoublesAndBytes db)
        {
            return new byte[]
			{
				db.b0, db.b1, db.b2, db.b3, db.b4, db.b5, db.b6, db.b7,
                db.b8, db.b9, db.b10, db.b11, db.b12, db.b13, db.b14, db.b15
			};
        }


        /// <summary>
        /// Takes column 0 of each row as longitude and column 1 as latitude, ignoring any further
        /// columns. The output has 16 bytes per row.
        /// </summary>
        public static byte[] Pack(Double[,] dbls)
        {
            int l = dbls.GetLength(0);
            DoublesAndBytes[] result = new DoublesAndBytes[l];
            for (int m = 0; m < l; m++)
            {
                result[m] = new DoublesAndBytes();
                result[m].lon = dbls[m, 0];
                result[m].lat = dbls[m, 1];
            }
            return Pack(result);
        }


        /// <summary>
        /// Packs each array on its own and then joins them with PackShpsAsShp, so a list holding
        /// one array yields plain bytes with no header.
        /// </summary>
        public static byte[] Pack(IList<DoublesAndBytes[]> shpDoubless)
        {
            List<byte[]> lst = new List<byte[]>();
            foreach (DoublesAndBytes[] dbs in shpDoubless)
            {
                lst.Add(DoublesAndBytes.Pack(dbs));
            }
            return PackShpsAsShp(lst);
        }


        public static byte[] Pack(DoublesAndBytes[] shpDoubles)
        {
            byte[] b = new byte[16 * shpDoubles.Length];
            for (int k = 0; k < shpDoubles.Length; k++)
            {
                b[16 * k] = shpDoubles[k].b0;
                b[16 * k + 1] = shpDoubles[k].b1;
                b[16 * k + 2] = shpDoubles[k].b2;
                b[16 * k + 3] = shpDoubles[k].b3;
                b[16 * k + 4] = shpDoubles[k].b4;
                b[16 * k + 5] = shpDoubles[k].b5;
                b[16 * k + 6] = shpDoubles[k].b6;
                b[16 * k + 7] = shpDoubles[k].b7;
                b[16 * k + 8] = shpDoubles[k].b8;
                b[16 * k + 9] = shpDoubles[k].b9;
                b[16 * k + 10] = shpDoubles[k].b10;
                b[16 * k + 11] = shpDoubles[k].b11;
                b[16 * k + 12] = shpDoubles[k].b12;
                b[16 * k + 13] = shpDoubles[k].b13;
                b[16 * k + 14] = shpDoubles[k].b14;
                b[16 * k + 15] = shpDoubles[k].b15;


            }
            return b;
        }


        /// <summary>
        /// Decodes only the first 16 bytes of b and ignores the rest.
        /// </summary>
        public static DoublesAndBytes Unpack(byte[] b)
        {
            return new DoublesAndBytes
            {
                b0 = b[0],
                b1 = b[1],
                b2 = b[2],
                b3 = b[3],
                b4 = b[4],
                b5 = b[5],
                b6 = b[6],
                b7 = b[7],
                b8 = b[8],
                b9 = b[9],
                b10 = b[10],
                b11 = b[11],
                b12 = b[12],
                b13 = b[13],
                b14 = b[14],
                b15 = b[15]

            };
        }


        /// <summary>
        /// A first longitude below -199 marks the multi-part layout. Any other value is read as one
        /// plain pair list.
        /// </summary>
        public static List<DoublesAndBytes[]> UnpackToArrays(byte[] b)
        {
            List<DoublesAndBytes[]> lst = new List<DoublesAndBytes[]>();
            DoublesAndBytes db = Read(b, 0);
            if (db.lon < -199.0)
            {
                // The header's lat holds the part count as a double, and rounding turns it back
                // into an integer. For header (-200, 2) with part lengths 32 and 48, the data
                // starts at 48, part one is bytes 48..80 and part two is bytes 80..128.
                int numParts = (int)Math.Round(db.lat);
                int start = 16 * (numParts + 1);
                for (int k = 0; k < numParts; k++)
                {
                    db = Read(b, k + 1);
                    int nextLen = (int)Math.Round(db.lat);
                    lst.Add(UnpackToArray(b, start, start + nextLen));
                    start += nextLen;
                }
            }
            else
            {
                lst.Add(DoublesAndBytes.UnpackToArray(b));
            }
            return lst;
        }


        /// <summary>
        /// Returns b.Length / 16 pairs, so trailing bytes that do not make a full record are
        /// dropped, and an empty array gives an empty result. Elements are filled in place, which
        /// works because the array holds structs.
        /// </summary>
        public static DoublesAndBytes[] UnpackToArray(byte[] b)
        {
            DoublesAndBytes[] result = new DoublesAndBytes[b.Length / 16];
            for (int k = 0; k < result.Length; k++)
            {
                result[k].b0 = b[16 * k];
                result[k].b1 = b[16 * k + 1];
                result[k].b2 = b[16 * k + 2];
                result[k].b3 = b[16 * k + 3];
                result[k].b4 = b[16 * k + 4];
                result[k].b5 = b[16 * k + 5];
                result[k].b6 = b[16 * k + 6];
                result[k].b7 = b[16 * k + 7];
                result[k].b8 = b[16 * k + 8];
                result[k].b9 = b[16 * k + 9];
                result[k].b10 = b[16 * k + 10];
                result[k].b11 = b[16 * k + 11];
                result[k].b12 = b[16 * k + 12];
                result[k].b13 = b[16 * k + 13];
                result[k].b14 = b[16 * k + 14];
                result[k].b15 = b[16 * k + 15];
            }
            return result;
        }

    }
}
